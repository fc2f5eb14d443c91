using System.Windows.Forms;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The properties of a folder of credentials, on its one page.
    /// </summary>
    public class CredFolderPropertiesControl : CredFolderProperties.General
    {
        /// <summary>
        /// The folder the folder is created in.
        /// </summary>
        public int ParentFolderId { get; set; }
    }
}
