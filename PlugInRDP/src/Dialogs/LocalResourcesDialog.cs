/*
 * Shows LocalResourcesControl in a form with OK and Cancel buttons, then hands the properties and
 * RDP control to InitNodes. The three properties are not cached: each read asks the control again,
 * so they reflect what the user left in it when the dialog closed.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using PlugInRDP.Controls;
using PlugInRDP.DataObjects;
using PlugInRDP.Properties;
using PlugInRDP.RDPControl;

namespace PlugInRDP.Dialogs
{
    /// <summary>
    /// Picks the local drives to redirect; the results are read after OK.
    /// </summary>
    public class LocalResourcesDialog : Office2007Form
    {
        private readonly LocalResourcesControl m_Control = new LocalResourcesControl();

        public LocalResourcesDialog(RDPLocalResourcesProperties props, RdpControl control)
        {
            Text = Resources.LocalResources_CustomizeDevicesResources;
            var buttonOK = new Button { Text = CloudAdminResources.Resources.ButtonOK, DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            var buttonCancel = new Button { Text = CloudAdminResources.Resources.ButtonCancel, DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            // Both buttons dock right, so Cancel, which is added later, sits at the far right with
            // OK to its left.
            buttons.Controls.Add(buttonOK);
            buttons.Controls.Add(buttonCancel);
            m_Control.Dock = DockStyle.Fill;
            // The fill control is added first because docking lays out later-added controls first.
            // The button panel therefore takes the bottom strip, and the fill gets the rest.
            Controls.Add(m_Control);
            Controls.Add(buttons);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            m_Control.InitNodes(props, control);
        }

        public CheckState DriveMapping => m_Control.GetDriveMapping();

        public List<RdpDrive> RdpDrives => m_Control.GetDrivesFromTree();

        public bool DynamicDrives => m_Control.GetDynamicDrives();
    }
}
