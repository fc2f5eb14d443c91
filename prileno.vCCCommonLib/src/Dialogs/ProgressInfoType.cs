namespace prileno.vCCCommonLib.Dialogs
{

    /// <summary>
    /// Enumeration für den jeweiligen Typus einer Information
    /// </summary>
    public enum ProgressInfoType
    {
        /// <summary>
        /// Normaler Typ
        /// </summary>
        Information,
        /// <summary>
        /// Vorgang wurde ausgeführt
        /// </summary>
        Successful,
        /// <summary>
        /// Hinweisvorgang
        /// </summary>
        Warning,
        /// <summary>
        /// Fehlervorganghinweis
        /// </summary>
        Error,

        // names the other parts use
        Info = Information,
        Normal = Information,
        Ok = Successful,
        Success = Successful
    }
}
