namespace CloudAdminCommon.Config
{
    /// <summary>
    /// Kinds of environment.
    /// </summary>
    public enum EnvironmentTypes
    {
        Personal,
        COMMAND_CENTER,
        CLOUD_ENVIRONMENT
    }
}
