using System.Windows.Forms;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The properties of a folder of external applications, on its one page.
    /// </summary>
    public class AppFolderPropertiesControl : AppFolderProperties.General
    {
        /// <summary>
        /// The folder the folder is created in.
        /// </summary>
        public int ParentFolderId { get; set; }
    }
}
