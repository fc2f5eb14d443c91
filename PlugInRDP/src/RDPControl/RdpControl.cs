using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using PlugInRDP.DataObjects;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Params;

namespace PlugInRDP.RDPControl
{
    /// <summary>
    /// The RDP client control: the program's RDP client (vRDControls) of a connection with the
    /// default parameters. Its drive list is that of the local drives the client can redirect.
    /// </summary>
    public class RdpControl : RdpClientControl
    {
        public RdpControl()
            : base(new ConnectionParams())
        {
        }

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
