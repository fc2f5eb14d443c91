namespace prileno.vCCDesktopFrontend.Controls.DatabaseManager
{
    /// <summary>
    /// The data the database manager wizard pages share.
    /// </summary>
    public class DatabaseManagerData
    {
    }
}
