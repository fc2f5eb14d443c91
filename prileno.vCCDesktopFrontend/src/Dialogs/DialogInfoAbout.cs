/*
 * Shows the application name and product version above a details list. The list has one row per
 * loaded module, with its name and version, read once from ModuleAccessor when the dialog is
 * built.
 */
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// The program's name and version and the loaded modules with their versions.
    /// </summary>
    public class DialogInfoAbout : Form
    {
        private Label labelProduct = new Label();
        private ListView listViewModules = new ListView();

        public DialogInfoAbout()
        {
            Text = GetResources.Res("DialogInfoAbout.Title");
            Size = new System.Drawing.Size(420, 320);
            StartPosition = FormStartPosition.CenterParent;
            labelProduct.Dock = DockStyle.Top;
            labelProduct.Height = 40;
            labelProduct.Text = GetXmlConfiguration.ApplicationName + " " + Application.ProductVersion;
            listViewModules.Dock = DockStyle.Fill;
            listViewModules.View = View.Details;
            listViewModules.Columns.Add(GetResources.Res("DialogInfoAbout.Module"), 240);
            listViewModules.Columns.Add(GetResources.Res("DialogInfoAbout.Version"), 120);
            foreach (IModuleComplete module in ModuleAccessor.Modules)
                listViewModules.Items.Add(new ListViewItem(new string[] { module.ModuleName, module.ModuleData.ModuleVersion }));
            // The label is added after the list so it is docked first and takes the top strip. The
            // filling list then gets the remaining area. Reversing the two adds would let the list
            // take the whole client area under the label.
            Controls.Add(listViewModules);
            Controls.Add(labelProduct);
        }
    }
}
