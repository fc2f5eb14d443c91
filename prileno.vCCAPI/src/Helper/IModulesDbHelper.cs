namespace prileno.vCCAPI.Helper
{
    /// <summary>
    /// Reads and writes the modules in the database.
    /// </summary>
    public interface IModulesDbHelper
    {
    }
}
