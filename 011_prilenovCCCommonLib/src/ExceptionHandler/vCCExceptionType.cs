namespace prileno.vCCCommonLib.ExceptionHandler
{
	#region vCCExceptionType Enumeration
    /// <summary>
    /// vCCExceptionType specifies the error type of the exception.
    /// </summary>
    public enum vCCExceptionType
    {
        /// <summary>
        /// Error
        /// </summary>
        Error = 1,
        /// <summary>
        /// Warning (used or obsolete)
        /// </summary>
        Warning = 2,
        /// <summary>
        /// Information (used or obsolete)
        /// </summary>
        Information = 4
    }
    #endregion
}
