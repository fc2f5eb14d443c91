namespace prileno.vRDCommonLib.Controls.CredFolderProperties
{
    /// <summary>
    /// Edits the name and description of a folder of credentials: the same page as the one of a folder of
    /// external applications.
    /// </summary>
    public class General : AppFolderProperties.General
    {
    }
}
