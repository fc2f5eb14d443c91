/*
 * Shows, in a read-only text box, the command line that starts the program for one sync item in
 * the current environment. The user can copy the line from there. The Close button accepts the
 * dialog.
 */
using System;
using System.Windows.Forms;
using CloudAdminCommon.Access;

namespace CloudAdminCommon.Dialogs
{
    /// <summary>
    /// Shows the command line that runs the sync of an item without the console window.
    /// </summary>
    public class SyncCommandLineInfo : Form
    {
        public SyncCommandLineInfo(string syncType, Guid itemId)
        {
            Text = CloudAdminResources.Resources.Button_CommandLineSync;
            Size = new System.Drawing.Size(520, 120);
            StartPosition = FormStartPosition.CenterParent;
            // The environment name is quoted so that spaces survive; for environment Test and sync
            // type Csv the text is the program name, ".exe /environment:\"Test\" /sync:Csv /item:"
            // and the item GUID in its default hyphenated format.
            Controls.Add(new TextBox
            {
                Dock = DockStyle.Top, ReadOnly = true,
                Text = ProgramName.Name + ".exe /environment:\"" + EnvironmentAccessor.CurrentEnvironment.EnvironmentName + "\" /sync:" + syncType + " /item:" + itemId
            });
            var buttonClose = new Button { Text = CloudAdminResources.Resources.ButtonClose, DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(buttonClose);
            AcceptButton = buttonClose;
        }
    }
}
