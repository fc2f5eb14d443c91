namespace prileno.vCCAPI.Common.Extensions
{
    /// <summary>
    /// Extensions of a server.
    /// </summary>
    public class ExtensionsServerBM
    {
    }
}
