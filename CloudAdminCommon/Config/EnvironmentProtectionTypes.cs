namespace CloudAdminCommon.Config
{
    /// <summary>
    /// How users log in to an environment; the first two are the login types of the login dialog.
    /// </summary>
    public enum EnvironmentProtectionTypes
    {
        WINDOWS_ACCOUNT = 0,
        USERNAME_PASSWORD = 1,
        PASSWORD_PROTECTED = 2
    }
}
