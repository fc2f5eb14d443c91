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
        Information = 4,

        // names the other parts use
        Default = Error,
        General = Error,
        GeneralException = Error,
        BasicException = Error,
        BusinessLogicException = Error,
        Critical = Error,
        Fatal = Error,
        ErrorMessage = Error,
        ErrorException = Error,
        Error_ = Error,
        Error_Exception = Error,
        ERROR_USER_OPERATION = Error,
        ErrorBackgroundTask = Error,
        ExceptionThrown = Error,
        SimpleException = Error,
        GUIError = Error,
        GetData = Error,
        VM_Error = Error,
        ValidationRoutine = Error,
        dbErrorSQL = Error,
        ConnectionFailed = Error,
        WarningException = Warning,
        QuestionOK = Information,
        Normal = Information,
        None = Information
    }
    #endregion
}
