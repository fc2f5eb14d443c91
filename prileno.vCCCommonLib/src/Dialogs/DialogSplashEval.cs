/*
 * Builds the start-up splash dialog that shows the product's license state and offers to continue,
 * buy, register or import a license. The constructor picks images, texts and target URLs from the
 * configuration and the current license. It then checks any time-limited license against the
 * database server's clock and either shows the days left or blocks the Continue button. The click
 * handlers open the URLs stored in the control Tags, or import a license file. The dialog's result
 * tells the caller whether to go on (OK), stop (Cancel) or restart after an import (Retry).
 */
using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace prileno.vCCCommonLib.Dialogs {
    using prileno.CommonLib.Helper;
    using prileno.vCCAPI.Resources;
    using prileno.vCCCommonLib.Configuration;
    using prileno.vCCCommonLib.Database;
    using prileno.vCCCommonLib.Helper;
    using prileno.vCCCommonLib.ModuleAccess;

    public partial class DialogSplashEval : DevComponents.DotNetBar.Office2007Form {
        
        public DialogSplashEval() {
            InitializeComponent();

            this.Text = GetResources.Res("ProductName");

            labelXEvalOver.Visible = false;

            CustomButtonStyles.SetGreenButtonStyle();

            buttonXContinue.Text = GetResources.Res("SplashScreen_Button_Start");
            buttonXImportLicense.Text = GetResources.Res("SplashScreen_Button_ImportLicense");
            buttonXBuy.Text = GetResources.Res("SplashScreen_Button_BuyFullVersion");
            panelExMoreInfo.Text = GetResources.Res("SplashScreen_Panel_MoreInfo");

            // Two layouts depend on the configuration: the RemoteDesktop branch, and the
            // CloudFactory branch in the else part. Each stores in the Tags the URLs that
            // panelExMoreInfo_Click and buttonXBuy_Click open later, so every branch must set both
            // Tags.
            if (GetXmlConfiguration.RemoteDesktop) {
                panelExMoreInfo.Tag = GetResources.Res("SplashvRDUrl");

                if (ModuleAccess.ModuleAccessor.License.EvalLicense) {
                    pictureBoxHeader.Image = Properties.Resources.header_eval_remotedesktop;
                    labelXInfoText.Text = GetResources.Res("SplashScreen_EvalInfo_vRD");
                    labelXEvalOver.Text = GetResources.Res("SplashScreen_EvalOver_vRD");
                    buttonXRegisterFreeware.Text = GetResources.Res("SplashScreen_Button_RegisterFreeware");
                    buttonXBuy.Tag = GetResources.Res("Menu.OrderLicense.vRD.Url");
                }
                else {
                    // This branch makes the header 40 pixels taller, so the form grows by the same
                    // amount and every control below the header moves down 40 pixels to keep its
                    // place relative to the header.
                    this.Height += 40;
                    pictureBoxHeader.Height += 40;

                    labelXInfoText.Location = new Point(labelXInfoText.Location.X, labelXInfoText.Location.Y + 40);
                    labelXEvalOver.Location = new Point(labelXEvalOver.Location.X, labelXEvalOver.Location.Y + 40);
                    buttonXRegisterFreeware.Location = new Point(buttonXRegisterFreeware.Location.X, buttonXRegisterFreeware.Location.Y + 40);
                    buttonXBuy.Location = new Point(buttonXBuy.Location.X, buttonXBuy.Location.Y + 40);
                    buttonXContinue.Location = new Point(buttonXContinue.Location.X, buttonXContinue.Location.Y + 40);
                    buttonXImportLicense.Location = new Point(buttonXImportLicense.Location.X, buttonXImportLicense.Location.Y + 40);
                    panelExMoreInfo.Location = new Point(panelExMoreInfo.Location.X, panelExMoreInfo.Location.Y + 40);
                    labelXLeftTime.Location = new Point(labelXLeftTime.Location.X, labelXLeftTime.Location.Y + 40);
                    pictureBox1.Location = new Point(labelXLeftTime.Location.X, labelXLeftTime.Location.Y + 40);

                    pictureBoxHeader.Image = Properties.Resources.header_freeware_remotedesktop;
                    labelXInfoText.Text = GetResources.Res("SplashScreen_FreewareInfo_vRD");
                    labelXEvalOver.Text = GetResources.Res("SplashScreen_EvalOver_vRD");
                    buttonXRegisterFreeware.Text = GetResources.Res("SplashScreen_Button_RegisterFreeware");
                    buttonXBuy.Tag = GetResources.Res("Menu.OrderLicense.vRD.Url");
                    buttonXContinue.Text = GetResources.Res("SplashScreen_Button_StartNow");
                    // The register-freeware button is hidden in this branch, so its text and click
                    // handler go unused here.
                    buttonXRegisterFreeware.Visible = false;
                }

            }
            else {
                pictureBoxHeader.Image = Properties.Resources.Splash_Header_CloudFactory;
                labelXInfoText.Text = GetResources.Res("SplashScreen_EvalInfo_CloudFactory");
                labelXEvalOver.Text = GetResources.Res("SplashScreen_EvalOver_CloudFactory");
                panelExMoreInfo.Tag = GetResources.Res("SplashCloudFactoryUrl");
                buttonXRegisterFreeware.Visible = false;
                buttonXBuy.Tag = GetResources.Res("SplashCloudFactoryUrl");
            }

            if (GetXmlConfiguration.BetaBuild) {
                buttonXImportLicense.Enabled = false;
            }

            // For a time-limited license, the install and last-logon dates stored in the core
            // license preference are checked against the current date from the database.
            if (ModuleAccessor.License.IsTimeBombed) {
                try {
                    CommonLib.License.TimeBomb timeBomb = CommonLib.License.LicenseHandler.GetTimeBombInfoFromLicense(Factory.Preferences.GetPreferences.GetValueAsString(Factory.Preferences.PreferencesTypes.CoreLicense));
                    DateTime serverTime = ConfigDb.GetCurrentDBDate();
                    Int32 timeLeft = 0;
                    // If the license has expired, Continue is disabled so the user can only buy,
                    // import or cancel. timeLeft stays 0 and the left-time label is hidden.
                    if (ModuleAccessor.CheckForExpiredLicense(timeBomb, serverTime, ModuleAccessor.License)) {
                        buttonXContinue.Enabled = false;
                        labelXEvalOver.Visible = true;
                        labelXLeftTime.Visible = false;
                    }
                    else {
                        // Days left are the license's day limit minus the whole days from install
                        // to last logon. For example, a limit of 30 days with 12 days between the
                        // two dates gives 18.
                        timeLeft = ModuleAccessor.License.ExpireDays - timeBomb.LastLogonDate.Subtract(timeBomb.InstallDate).Days;
                    }
                    labelXLeftTime.Text = string.Format(GetResources.Res("SplashScreen_EvalTimeLeft"), timeLeft);
                }
                catch (Exception) { }
            }
            else {
                // Without a time limit, freeware shows its own message and any other license type
                // shows "??" in the days-left text.
                if (ModuleAccessor.License.ProdLicType == CommonLib.License.ProductType.Freeware) {
                    labelXLeftTime.Text = GetResources.Res("SplashScreen_UsingFreeware");
                }
                else {
                    labelXLeftTime.Text = string.Format(GetResources.Res("SplashScreen_EvalTimeLeft"), "??");
                }
            }

            // The result starts as Cancel. Continue replaces it with OK and a successful license
            // import replaces it with Retry, so callers of StartDialog can tell the three outcomes
            // apart.
            DialogResult = DialogResult.Cancel;
        }
        
        #region Public Methods
        public DialogResult StartDialog() {
            return this.ShowDialog();
        }
        #endregion

        #region Events
        private void buttonXBuy_Click(object sender, EventArgs e) {
            // The Tag holds the URL chosen in the constructor for the current product branch.
            StartProcess.StartUrlProcess((string)buttonXBuy.Tag);
        }

        private void buttonXContinue_Click(object sender, EventArgs e) {
            DialogResult = DialogResult.OK;
            this.Close();
        }

        private void buttonXImportLicense_Click(object sender, EventArgs e) {
            openFileDialog1.Title = GetResources.Res("DialogDatabaseManager.ChooseLicenseFile.Header.Text");
            openFileDialog1.Filter = GetResources.ResX("DialogInfoAbout.ImportLicense.FileFilter");
            // FileName is cleared so the empty check below catches a dialog that returns no
            // selection. RestoreDirectory puts the working directory back after browsing.
            openFileDialog1.FileName = String.Empty;
            openFileDialog1.InitialDirectory = System.IO.Directory.GetCurrentDirectory();
            openFileDialog1.RestoreDirectory = true;
            if (openFileDialog1.ShowDialog() == DialogResult.OK && !openFileDialog1.FileName.Equals(String.Empty)) {
                if (LicenseHelper.ImportNewLicenseFromFile(openFileDialog1.FileName, true)) {
                    MessageBox.Show(this,
                                        GetResources.Res("DialogInfoAbout.RestartApp.Text"),
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.InformationCaption),
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information);
                    // Retry tells the caller that a new license was imported and the application
                    // has to restart, which the message box has just told the user.
                    DialogResult = DialogResult.Retry;
                    this.Close();
                }
            }
        }

        private void buttonXRegisterFreeware_Click(object sender, EventArgs e) {
            StartProcess.StartUrlProcess(GetResources.Res("SplashFreewareReg")); 
        }

        private void panelExMoreInfo_Click(object sender, EventArgs e) {
            StartProcess.StartUrlProcess((string)panelExMoreInfo.Tag);
        }
        #endregion

    }

}
