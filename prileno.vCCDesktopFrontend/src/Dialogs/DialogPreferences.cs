/*
 * Builds one tab per preferences page listed by ModuleAccessor. Each page's control is loaded from
 * its assembly by type name, and LoadPreferences runs before the page is shown. OK goes through
 * the tabs in order and saves each page that reports a change. The first failed save stops it with
 * that tab selected. Only when every save passes does it reload the configuration from the
 * database and close with OK.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using prileno.vCCAPI.Preferences;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// The preferences: one tab for each preferences page of the loaded modules.
    /// </summary>
    public class DialogPreferences : Form
    {
        private TabControl tabControlPages = new TabControl();
        private Button buttonOK = new Button();
        private Button buttonCancel = new Button();

        public DialogPreferences()
        {
            Text = GetResources.Res("DialogPreferences.Title");
            Size = new System.Drawing.Size(640, 480);
            StartPosition = FormStartPosition.CenterParent;
            tabControlPages.Dock = DockStyle.Fill;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
            buttonCancel.Text = GetResources.Res("Cancel");
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonOK.Text = GetResources.Res("OK");
            buttonOK.Click += new EventHandler(buttonOK_Click);
            buttons.Controls.Add(buttonCancel);
            buttons.Controls.Add(buttonOK);
            Controls.Add(tabControlPages);
            Controls.Add(buttons);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;

            foreach (PreferencesTabPage page in ModuleAccessor.GetPreferencesTabPages())
            {
                // The assembly file name is resolved against ModuleAccessor.CurrentExecutionPath.
                Assembly assembly = Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, page.AssemblyName));
                // CreateInstance matches the type name ignoring case. The instance must be both a
                // Control and an IPreferencesTabPage, or the casts throw.
                Control control = (Control)assembly.CreateInstance(page.ControlFullName, true);
                IPreferencesTabPage preferencesPage = (IPreferencesTabPage)control;
                preferencesPage.LoadPreferences();
                TabPage tab = new TabPage(preferencesPage.Title);
                control.Dock = DockStyle.Fill;
                tab.Controls.Add(control);
                tabControlPages.TabPages.Add(tab);
            }
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            foreach (TabPage tab in tabControlPages.TabPages)
            {
                // Each tab holds only the page control added in the constructor, so Controls[0] is
                // the page itself.
                IPreferencesTabPage page = (IPreferencesTabPage)tab.Controls[0];
                if (page.HasChanged() && !page.SavePreferences())
                {
                    // Pages saved earlier in this pass stay saved. A later OK saves again only the
                    // pages whose HasChanged still returns true.
                    tabControlPages.SelectedTab = tab;
                    return;
                }
            }
            // Reloading lets GetPreferences return the newly saved values before the dialog
            // closes.
            GetPreferences.LoadConfigurationFromDatabase();
            DialogResult = DialogResult.OK;
        }
    }
}
