using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// The environments: the database the console works on. Connect makes the given connection
    /// the first instance of the configuration file; Switch (Retry) starts the program again.
    /// </summary>
    public class DialogDatabaseManager : Form
    {
        private bool m_Connected;
        private TextBox textBoxConnection = new TextBox();
        private Button buttonConnect = new Button();
        private Button buttonSwitch = new Button();
        private Button buttonCancel = new Button();

        /// <summary>
        /// When set, the module versions are checked against the versions this console supports.
        /// </summary>
        public static bool CheckVersion { get; set; }

        public DialogDatabaseManager(bool showEnvironments)
        {
            Text = GetResources.Res("DialogDatabaseManager.Title");
            Size = new System.Drawing.Size(480, 150);
            StartPosition = FormStartPosition.CenterScreen;
            textBoxConnection.Dock = DockStyle.Top;
            textBoxConnection.Text = GetDbProvider.GetConnectionString();
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
            buttonCancel.Text = GetResources.Res("Cancel");
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonSwitch.Text = GetResources.Res("DialogDatabaseManager.Switch");
            buttonSwitch.DialogResult = DialogResult.Retry;
            buttonSwitch.Visible = showEnvironments;
            buttonConnect.Text = GetResources.Res("DialogDatabaseManager.Connect");
            buttonConnect.Click += new EventHandler(buttonConnect_Click);
            buttons.Controls.Add(buttonCancel);
            buttons.Controls.Add(buttonSwitch);
            buttons.Controls.Add(buttonConnect);
            Controls.Add(textBoxConnection);
            Controls.Add(buttons);
            AcceptButton = buttonConnect;
            CancelButton = buttonCancel;
        }

        public bool Connected
        {
            get { return m_Connected; }
        }

        public void ResetActiveConnection()
        {
            m_Connected = false;
        }

        /// <summary>
        /// Installs or updates the tables of the loaded modules in the database; then true when
        /// version checking is off or every loaded module has a supported version.
        /// </summary>
        public bool CheckModuleVersions()
        {
            if (!InstallModules(GetDbProvider.GetConnectionString(), GetXmlConfiguration.GetValueAsString("AccessUser"), false))
                return false;
            if (!CheckVersion)
                return true;
            foreach (IModuleComplete module in ModuleAccessor.Modules)
                if (!ModuleAccessor.CheckLicenseVersion(module.ModuleData.ModuleVersion))
                    return false;
            return true;
        }

        /// <summary>
        /// Installs the modules into the database that the given configuration file names,
        /// without any interface.
        /// </summary>
        public bool CreateDatabaseSilent(string installFile)
        {
            try
            {
                GetXmlConfiguration.CustomizedConfigurationFile = installFile;
                GetXmlConfiguration.LoadConfiguration(string.Empty);
                GetXmlConfiguration.FileMode = false;
                // the core tables and procedures come first: the licence and the module versions are read from them
                InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, GetXmlConfiguration.GetValueAsString("AccessUser"), GetDbProvider.GetConnectionString())
                    .ExecuteDbScripts(new string[] { "Schema.sql", "StoredProc.sql" }, true);
                if (!GetDbProvider.CheckConnectionString() || !ModuleAccessor.LoadModules(true))
                    return false;
                return InstallModules(GetDbProvider.GetConnectionString(), GetXmlConfiguration.GetValueAsString("AccessUser"), true);
            }
            catch (Exception err)
            {
                vCCException.LogError(vCCExceptionType.BasicException, err, vCCExceptionSource.Database, GetResources.ResError("DialogDatabaseManager.CreateDatabase.Error"), false);
                return false;
            }
        }

        /// <summary>
        /// Installs each loaded module that has an install by what it says of the version the
        /// database holds for it; false when a module can't use that database.
        /// </summary>
        private static bool InstallModules(string connectionString, string accessUser, bool silent)
        {
            foreach (IModuleComplete module in ModuleAccessor.Modules)
            {
                IModuleInstall install = module.ModuleData.ModuleOriginal as IModuleInstall;
                if (install == null)
                    continue;
                string installedVersion = ModulesDb.GetModuleVersion(module.ModuleData.ModuleEnum, connectionString);
                switch (install.CheckModuleVersion(installedVersion))
                {
                    case InstallValidation.NotInstalled:
                        install.InstallModule(connectionString, accessUser, string.Empty, silent);
                        break;
                    case InstallValidation.DatabaseUpdate:
                        install.InstallModule(connectionString, accessUser, installedVersion, silent);
                        break;
                    case InstallValidation.NoUpdate:
                        return false;
                }
            }
            return true;
        }

        private void buttonConnect_Click(object sender, EventArgs e)
        {
            GetXmlConfiguration.LoadConfiguration(textBoxConnection.Text, "Database");
            if (!GetDbProvider.CheckConnectionString())
            {
                MessageBox.Show(this, GetResources.ResError("DialogDatabaseManager.Connect.Error"), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            SaveAsFirstInstance(textBoxConnection.Text);
            m_Connected = true;
            DialogResult = DialogResult.OK;
        }

        private static void SaveAsFirstInstance(string connectionString)
        {
            XmlDocument doc = new XmlDocument();
            if (File.Exists(GetXmlConfiguration.ConfigurationFile))
                doc.Load(GetXmlConfiguration.ConfigurationFile);
            else
                doc.AppendChild(doc.CreateElement("Configuration"));
            XmlElement instance = doc.CreateElement("Instance");
            instance.SetAttribute("Name", "Database");
            instance.AppendChild(doc.CreateElement("vCCDbConnection")).InnerText = connectionString;
            doc.DocumentElement.PrependChild(instance);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(GetXmlConfiguration.ConfigurationFile)));
            doc.Save(GetXmlConfiguration.ConfigurationFile);
        }
    }
}
