namespace prileno.vCCDesktop
{
    /// <summary>
    /// State of the start that the login dialog reports: a normal logon or the licence or module
    /// problem found before it.
    /// </summary>
    public enum LoginState
    {
        NormalLogon = 0,
        Normal = NormalLogon,
        OfflineLogin,
        EvalLicenseExpired,
        LicenseExpired,
        HostNotAllowed,
        ErrorVerifyTimeBomb,
        ErrorModulesNotFound
    }
}
