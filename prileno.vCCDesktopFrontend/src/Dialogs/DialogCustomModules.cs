/*
 * Fills a list box once, in the constructor, with the display text of each custom module from
 * ModulesDb. Nothing refreshes it while the dialog is open.
 */
using System.Windows.Forms;
using prileno.CommonLib.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// Lists the custom modules of the environment.
    /// </summary>
    public class DialogCustomModules : Form
    {
        private ListBox listBoxModules = new ListBox();

        public DialogCustomModules()
        {
            Text = GetResources.Res("DialogCustomModules.Title");
            Size = new System.Drawing.Size(400, 300);
            StartPosition = FormStartPosition.CenterParent;
            listBoxModules.Dock = DockStyle.Fill;
            // A null result from GetCustomModules is treated as an empty list, which leaves the
            // list box empty.
            foreach (ListOfValues module in ModulesDb.GetCustomModules() ?? new System.Collections.Generic.List<ListOfValues>())
                listBoxModules.Items.Add(module.Text);
            Controls.Add(listBoxModules);
        }
    }
}
