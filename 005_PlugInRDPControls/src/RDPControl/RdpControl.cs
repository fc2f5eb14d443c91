using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using PlugInRDP.DataObjects;

namespace PlugInRDP.RDPControl
{
    /// <summary>
    /// The RDP client control. Its drive list is that of the local drives the client can redirect.
    /// </summary>
    public class RdpControl : UserControl
    {
        /// <summary>
        /// The local drives, none redirected yet.
        /// </summary>
        public List<RdpDrive> RdpDrives
        {
            get
            {
                var drives = new List<RdpDrive>();
                foreach (DriveInfo drive in DriveInfo.GetDrives())
                    drives.Add(new RdpDrive { Name = drive.Name });
                return drives;
            }
        }
    }
}
