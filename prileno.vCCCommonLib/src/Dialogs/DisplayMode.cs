namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Enumeration for different display modes.
    /// </summary>
    public enum DisplayMode 
    { 
        /// <summary>
        /// Values are implicit, from Information at 0 to Question at 5, so inserting a member
        /// shifts all that follow.
        /// </summary>
        Information, 
        About,
        Forbidden,
        Warning,
        Stopp,
        Question 
    }
}
