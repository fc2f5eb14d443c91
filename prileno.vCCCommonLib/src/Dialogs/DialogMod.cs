namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Enum für Dialog-Modus
    /// </summary>
    public enum DialogMod
    {            
        /// <summary>Ja/Nein Abfrage</summary>
        Question = 0,
        /// <summary>Normaler Informationsdialog</summary>
        Show = 1,            
    }
}
