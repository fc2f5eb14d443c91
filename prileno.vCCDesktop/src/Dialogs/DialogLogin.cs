/*
 * A Windows Forms dialog that gathers an environment, logon method, domain, username and password,
 * and passes them to UserLogin.Login, whose return value becomes the dialog result. The
 * constructor builds the controls, loads localized text and places the form. It then either loads
 * domain trusts and the last saved login, or, in file mode, hides the network-login controls and
 * adapts to the environment protection. A non-normal login state disables input and shows a
 * message with a license import button. The text-box, checkbox and logon-method handlers call one
 * another to keep the login button and domain combo in step with which fields are filled.
 */
using System;
using System.Collections.Generic;
using System.Security.Principal;
using System.Text;
using System.Drawing;
using System.Windows.Forms;

using prileno.vCCCommonLib.Configuration; // for ProfileData saving and others
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.User;
using prileno.vCCCommonLib;
using prileno.vCCAPI;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.Win32APICommonLib;

namespace prileno.vCCDesktop.Dialogs
{
	/// <summary>
	/// The dialog closes with the result returned by UserLogin.Login, with Cancel from the cancel
	/// button, or with Retry from the environment button.
	/// </summary>
	public class DialogLogin : Form
	{
		#region private data
		/// <summary>
		/// Filled by getLastLoginSettings from the profile, and only outside file mode.
		/// SetIntegratedState reads it to reselect the matching domain.
		/// </summary>
		private string m_lastLoginDomain;
		/// <summary>
		/// Read at the same time as m_lastLoginDomain. SetIntegratedState(true) copies it back into
		/// the username box whenever integrated login is turned off.
		/// </summary>
		private string m_lastLoginName;

		/// <summary>
		/// A list of domains the user (DOMAIN\user) is trusted by.
		///	These domains (trustedDomains) differ from domains that trust a user (user@domain)
		/// </summary>
		private System.Collections.Generic.List<DsDomainTrust> m_DomainList;
		public IPrincipal NewPrincipal = null;
		/// <summary>
		/// Assigned only in file mode; otherwise it keeps the enum's default value. In both cases
		/// it is passed unchanged to UserLogin.Login.
		/// </summary>
		private EnvironmentProtection m_EnvironmentProtection;
		#endregion

		#region designer data
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label labelLoginMethod;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.TextBox textBoxPassword;
		private System.Windows.Forms.TextBox textBoxUser;
		private System.Windows.Forms.Button buttonLogin;
		private System.Windows.Forms.ComboBox comboBoxDomain;
		private System.Windows.Forms.CheckBox checkBoxIntegrated;
		private System.Windows.Forms.Label labelLoginMessage;
		private System.Windows.Forms.Label labelWelcome;
		private System.Windows.Forms.Label labelDomain;
		private System.Windows.Forms.Label labelUsername;
		private System.Windows.Forms.Label labelPassword;
		private System.Windows.Forms.Button buttonImportLicense;
		private System.Windows.Forms.OpenFileDialog openFileDialog;
		private System.Windows.Forms.Label labelImportLicense;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Label labelEnvironment;
		private System.Windows.Forms.Button buttonSelectEnvironment;
		private System.Windows.Forms.TextBox textBoxEnvironment;
		private System.Windows.Forms.ComboBox comboBoxLogonMethod;
		private System.Windows.Forms.CheckBox checkBoxChangePassword;
		#endregion

		/// <summary>
		/// Records which text box last had focus, so buttonOK_Click can return focus there when a
		/// login attempt leaves the dialog open.
		/// </summary>
		bool m_LastFocusOnUsername = true;


		/// <param name="loginState">Informs whether login is done due to login offline and other states</param>
		public DialogLogin(LoginState loginState)
		{
			// ----- initialize form -----
			InitializeComponent();

			// ----- read resources -----
			ReadResources();

			// ----- place the login form on last position -----
			SetPositionOfDialog();

			// ----- properties for cancel button -----
			buttonCancel.DialogResult = DialogResult.Cancel;

			// ----- fill combobox -----
			fillEnvironmentComboBox();

			// Outside file mode the domain combo is filled before the last settings are applied,
			// because SetIntegratedState selects domain items by index. In file mode m_DomainList
			// stays null and is passed to Login as null.
			if (!GetXmlConfiguration.FileMode)
			{
				// ----- get a list of all trusted domains (trustedDomains) -----
				m_DomainList = UserLogin.GetDomainList();

				// ----- fill domain combo box -----
				FillDomainComboBox(comboBoxDomain, m_DomainList);

				// ----- get last login settings and set them -----
				getLastLoginSettings();
			}

			// ----- autoselect user or password text -----
			textBoxUser.Enter += new System.EventHandler(textBoxUser_Enter);
			textBoxPassword.Enter += new System.EventHandler(textBoxPassword_Enter);

			// The help button and F1 both lead to the same help topic through
			// DialogLogin_HelpButtonClicked.
			HelpButtonClicked += new System.ComponentModel.CancelEventHandler(DialogLogin_HelpButtonClicked);
			this.HelpRequested += new HelpEventHandler(DialogLogin_HelpRequested);

			// The shortcut is attached only to the username box, so it works only while that box
			// has focus.
			textBoxUser.KeyDown += new KeyEventHandler(DialogLogin_KeyDown);

			textBoxPassword.GotFocus += new EventHandler(textBoxPassword_GotFocus);
			textBoxUser.GotFocus += new EventHandler(textBoxUser_GotFocus);
			// Holds the 24 extra pixels the message row adds in a non-normal state, so the
			// file-mode heights below can include it.
			int lastHeight = 0;
			// ----- show add. message in case of login with LoginState.OfflineLogin -----
			if (loginState != LoginState.Normal)
			{
				// ----- disable controls for login -----
				textBoxPassword.Enabled = false;
				textBoxUser.Enabled = false;
				checkBoxIntegrated.Enabled = false;
				comboBoxDomain.Enabled = false;
				buttonLogin.Enabled = false;

				// ----- show controls for license import -----
				buttonImportLicense.Visible = true;
				labelImportLicense.Visible = true;

				// Beta builds hide the import controls that were just shown, leaving only the
				// message.
				if( GetXmlConfiguration.BetaBuild == true ) 
				{ 
					labelImportLicense.Visible = false;
					buttonImportLicense.Visible = false;
					
				}

				labelLoginMessage.Visible = true;
				
				// 295 against 271 for the normal case: the difference is the 24-pixel message row,
				// which lastHeight records next.
				Size = new System.Drawing.Size(405, 295);
				lastHeight = 24;

				// States that are not listed leave the message label with its designer text, which
				// is empty.
				switch (loginState)
				{
					case LoginState.EvalLicenseExpired:
						labelLoginMessage.Text = GetResources.Res("DialogLogin.EvalLicenseExpired.Text");
						break;

					case LoginState.LicenseExpired:
						labelLoginMessage.Text = GetResources.Res("DialogLogin.LicenseExpired.Text");
						break;

					case LoginState.HostNotAllowed:
						labelLoginMessage.Text = GetResources.Res("DialogLogin.HostNotAllowed.Text");
                        break;

					case LoginState.ErrorVerifyTimeBomb:
						labelLoginMessage.Text = GetResources.Res("DialogLogin.ErrorVerifyTimeBomb.Text");
						break;

                    case LoginState.ErrorModulesNotFound:
                        labelLoginMessage.Text = GetResources.Res("DialogLogin.ErrorModulesNotFound.Text");
                        break;
				}
			}
			else
			{
				Size = new System.Drawing.Size(405, 271);
				labelLoginMessage.Visible = false;
			}

			if (GetXmlConfiguration.FileMode)
			{
				labelDomain.Visible = false;
				labelLoginMethod.Visible = false;
				comboBoxDomain.Visible = false;
				comboBoxLogonMethod.Visible = false;
				checkBoxIntegrated.Visible = false;
				labelUsername.Visible = false;
				textBoxUser.Visible = false;

				// The username and logon-method rows are hidden, so the password row moves up into
				// the logon-method row's position.
				labelPassword.Location = labelLoginMethod.Location;
				textBoxPassword.Location = comboBoxLogonMethod.Location;

				textBoxPassword.Enabled = true;
				labelPassword.Enabled = true;

                m_EnvironmentProtection = UserLogin.GetEnvironmentProtection();
				
                // Without a local password there is nothing to type. The group box and form shrink
                // to 192 pixels, or 216 with the message row, and the login button keeps whatever
                // state it already has.
                if (m_EnvironmentProtection != EnvironmentProtection.LocalPassword)
                {
                    labelPassword.Enabled = false;
                    textBoxPassword.Enabled = false;

                    groupBox1.Height = 75;
					Height = 192 + lastHeight;
                    labelLoginMessage.Location = new System.Drawing.Point(labelLoginMessage.Location.X, 161);
                }
                else
                {
					// The login button stays disabled until textBoxPassword_TextChanged sees a
					// non-empty password. Height is 218, or 242 with the message row.
					buttonLogin.Enabled = false;
					textBoxPassword.Focus();
                    textBoxPassword.Select();

                    checkBoxChangePassword.Visible = true;
                    checkBoxChangePassword.Location = checkBoxIntegrated.Location;

                    groupBox1.Height = 101;
                    labelLoginMessage.Location = new System.Drawing.Point(labelLoginMessage.Location.X, 187);

					Height = 218 + lastHeight;
                }
			}
			else
			{
				// The network layout adds a 26-pixel row. For example, 271 becomes 297, and 295
				// becomes 321, which is exactly the designer's MaximumSize.
				this.Size = new System.Drawing.Size(this.Size.Width, this.Size.Height + 26);
				// An initial focus is chosen only for password logon without integrated login. If
				// a username was restored, focus goes straight to the password box.
				if (comboBoxLogonMethod.SelectedIndex == 1 && !checkBoxIntegrated.Checked)
				{
					if (textBoxUser.Text.Length > 0)
					{
						textBoxPassword.Focus();
						textBoxPassword.Select();
					}
					else
					{
						textBoxUser.Focus();
						textBoxUser.Select();
					}
				}
			}
		}

		#region public properties
		public string Domain
		{
			set
			{
				// Write-only. The domain combo is a DropDownList, so assigning Text selects an
				// item only when one with that display text exists.
				comboBoxDomain.Text = value;
			}
		}

		public string Username
		{
			set
			{
				textBoxUser.Text = value;
			}
		}

		public string Password
		{
			set
			{
				textBoxPassword.Text = value;
			}
		}

		public string Integrated
		{
			set
			{
				// The comparison ignores case: "True" and "TRUE" check the box, and any other
				// string unchecks it. A null value throws NullReferenceException at ToLower.
				// Checking the box runs SetIntegratedState through the CheckedChanged handler.
				checkBoxIntegrated.Checked = value.ToLower().Equals("true");
			}
		}

		public bool NoEnvironmentSwitch
		{
			set
			{
				// The assigned value is not read: any assignment disables the environment button.
				buttonSelectEnvironment.Enabled = false;
			}
		}
		#endregion

		/// <summary>
		/// This runs before the constructor resizes the form, so Width and Height here are the
		/// designer's values. Because StartPosition is Manual, the later resizing keeps the
		/// top-left corner chosen here.
		/// </summary>
		private void SetPositionOfDialog()
		{
			int x = ProfileData.GetValueAsInt32(ProfileKeys.LoginX);
			int y = ProfileData.GetValueAsInt32(ProfileKeys.LoginY);

			// The saved coordinates only choose the screen, by the dialog's centre point. The
			// dialog is then centred on that screen. For example, on a 1920x1080 screen with its
			// working area at 0,0, a 405x271 form gets Left 960-202=758 and Top 540-135=405.
			Screen myScreen = Screen.FromPoint(new Point(x + Width / 2, y + Height / 2));

			if (myScreen != null)
			{
				// Set position of dialog to center of available screen space
				this.DesktopBounds = new Rectangle(new Point(myScreen.WorkingArea.Left + myScreen.Bounds.Width / 2 - Width / 2,
															myScreen.WorkingArea.Top + myScreen.Bounds.Height / 2 - Height / 2),
													new Size(Width,
															Height)
													);

				//Check to see if position of dialog is inside the boundaries of the screen
				if (myScreen.Bounds.Contains(this.DesktopBounds))
					return;

				//If not in bounds move it to the upper left corner of the screen
				this.DesktopBounds = new Rectangle(new Point(myScreen.Bounds.Left,
															myScreen.Bounds.Top),
													new Size(this.MinimumSize.Width,
															this.MinimumSize.Height)
													);
			}
			else
			{
				// Fallback used when no screen object was obtained.
				StartPosition = FormStartPosition.CenterScreen;
			}
		}

		private void textBoxUser_GotFocus(object sender, EventArgs e)
		{
			m_LastFocusOnUsername = true;
		}


		private void textBoxPassword_GotFocus(object sender, EventArgs e)
		{
			m_LastFocusOnUsername = false;
		}

		private void DialogLogin_KeyDown(object sender, KeyEventArgs e)
		{
			// [CTRL]+[SHIFT]+[S] pressed ??
			if (e.Control && e.Shift && e.KeyCode == Keys.S)
			{
				// Puts the machine name with a fixed suffix, the Windows user name and the current
				// user's SID into the clipboard, separated by spaces.
				Clipboard.SetText(System.Environment.MachineName + ".domain.local " + System.Environment.UserName + " " + WindowsIdentity.GetCurrent().User.Value);
			}
		}


		private void ReadResources()
		{
			this.Text = GetResources.Res("DialogLogin.Title.Text");
			labelWelcome.Text = GetXmlConfiguration.ApplicationName; 
            checkBoxIntegrated.Text = GetResources.Res("DialogLogin.checkBoxIntegrated.Text");
			buttonLogin.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonLogin);
            buttonCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonCancel);
			labelUsername.Text = GetResources.Res("DialogLogin.labelUsername.Text");
			labelPassword.Text = GetResources.Res("DialogLogin.labelPassword.Text");
			labelDomain.Text = GetResources.Res("DialogLogin.labelDomain.Text");

            labelImportLicense.Text = GetResources.Res("DialogLogin.LabelImportLicense.Text");
			labelEnvironment.Text = GetResources.Res("DialogLogin.LabelEnvironment.Text");

            labelLoginMethod.Text = GetResources.Res("DialogLogin.labelLoginMethod.Text");
            // The order of these two items is relied on throughout the class: index 0 is the SID
            // method and index 1 is the password method.
            comboBoxLogonMethod.Items.Clear();
            comboBoxLogonMethod.Items.Add(GetResources.Res("DialogLogin.LoginMethod.UserSID.Text"));
            comboBoxLogonMethod.Items.Add(GetResources.Res("DialogLogin.LoginMethod.Password.Text"));

            buttonImportLicense.Text = GetResources.Res("DialogLogin.ButtonImportLicense.Text");

            checkBoxChangePassword.Text = GetResources.Res("DialogLogin.CheckBoxChangePassword.Text");
         
			// Replaces the designer's English file filter with the localized one.
			this.openFileDialog.Filter = GetResources.ResX("DialogInfoAbout.ImportLicense.FileFilter");
			// The logo image is loaded from an embedded resource of the frontend module.
			pictureBox1.Image = ModuleAccessor.GetImageFromModule(ModuleTypes.vCCDesktopFrontend, "prileno.vCCResources.Pics.img_logon.jpg");
		}
		


		/// <summary>
		/// The result of Login is assigned to DialogResult. For a modal form, any value other than
		/// None closes it, and None keeps it open for another try.
		/// </summary>
		private void buttonOK_Click(object sender, EventArgs e)
		{
            try
            {
				this.Cursor = Cursors.WaitCursor;
				Cursor.Current = Cursors.WaitCursor;
				this.Invalidate();

				// The old message is cleared and repainted immediately, because the Login call
				// below blocks the UI thread.
				labelLoginMessage.Text = string.Empty;
				labelLoginMessage.Refresh();

                string failReason = string.Empty;
                DialogResult = UserLogin.Login(this, m_EnvironmentProtection, textBoxUser.Text, textBoxPassword.Text, checkBoxIntegrated.Checked, comboBoxLogonMethod.SelectedIndex, (DsDomainTrust)comboBoxDomain.SelectedItem, m_DomainList, checkBoxChangePassword.Checked, ref failReason);
            }
            catch (Exception exception)
            {
                // On an exception DialogResult is not assigned, so the dialog stays open after the
                // error is logged.
                vCCException.LogError(vCCExceptionType.Fatal, exception, vCCExceptionSource.CheckArgument, exception.Message);
            }
            finally
            {
				this.Cursor = Cursors.Default;
				Cursor.Current = Cursors.Default;
            }

			// Focus goes back to the box that last had it, which only matters when the dialog
			// remains open.
			if (m_LastFocusOnUsername)
			{
				textBoxUser.Focus();
			}
			else
			{
				textBoxPassword.Focus();
			}
        }


		#region Help

		private void DialogLogin_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			// F1 passes null arguments, so the Cancel assignment below is skipped for it.
			DialogLogin_HelpButtonClicked(null, null);
		}

		private void DialogLogin_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
		{
			HelpFileCaller.OpenHelpTopic(1003);

			if (e != null)
			{
				// Marks the help-button click as handled after the topic has been opened.
				e.Cancel = true;
			}
		}
		#endregion


		#region form: Login

		private void checkBoxIntegrated_CheckedChanged(object sender, System.EventArgs e)
		{
			// This always passes true, so turning integrated login off restores the last saved
			// username and domain.
			SetIntegratedState(true);
		}

		/// <summary>
		/// Enables login button or not. And if user is atomatically a local user we diable
		/// the domain list since a local domain name MUST not be specified.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void textBoxUser_TextChanged(object sender, System.EventArgs e)
		{
            // SID method: a username alone is enough to enable login, and the password is ignored.
            if (comboBoxLogonMethod.SelectedIndex == 0)
            {
                if (string.IsNullOrEmpty(textBoxUser.Text))
                {
                    buttonLogin.Enabled = false;
                }
                else
                {
                    buttonLogin.Enabled = true;
                }

                //If a user is defined as an e-Mail address we disable the trusted domain list
                //that needs to contain the user's trusted domains.
                if (textBoxUser.Text.IndexOf("@") >= 0 || textBoxUser.Text.IndexOf("\\") >= 0)
                {
                    comboBoxDomain.Enabled = false;
                }
                else
                {
                    comboBoxDomain.Enabled = true;
                }
            }
            else
            {
                // Password method: both fields must be non-empty. textBoxPassword_TextChanged
                // applies the same test, so editing either box updates the button.
                if (!string.IsNullOrEmpty(textBoxPassword.Text) && !string.IsNullOrEmpty(textBoxUser.Text))
                {
                    buttonLogin.Enabled = true;
                }
                else
                {
                    buttonLogin.Enabled = false;
                }
            }
		}
		#endregion

        private void buttonImportLicense_Click(object sender, EventArgs e)
        {
            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                if (!string.IsNullOrEmpty(openFileDialog.FileName))
                {
                    // Only a successful import shows the restart notice and restarts the
                    // application. A cancelled dialog, an empty file name or a failed import leave
                    // the login dialog unchanged.
                    if (LicenseHelper.ImportNewLicenseFromFile(openFileDialog.FileName, true))
                    {
                        MessageBox.Show(this, GetResources.Res("DialogInfoAbout.RestartApp.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ProgramName), MessageBoxButtons.OK, MessageBoxIcon.Information);

                        Application.Restart();
                    }
                }
            }
        }

		private void textBoxUser_Enter(object sender, EventArgs e)
		{
			textBoxUser.SelectAll();
		}

		private void textBoxPassword_Enter(object sender, EventArgs e)
		{
			textBoxPassword.SelectAll();
		}

        private void buttonSelectEnvironment_Click(object sender, EventArgs e)
        {
			// Closing with Retry leaves the choice of another environment to whoever showed this
			// dialog.
			DialogResult = DialogResult.Retry;
        }

        /// <summary>
        /// User selected another logon method or the initial value has been set
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxLogonMethod_SelectedIndexChanged(object sender, EventArgs e)
        {
			// Whatever domain state is set in this branch, the call at the end of the method
			// decides the final one. SetIntegratedState disables the domain combo, or
			// textBoxUser_TextChanged enables it depending on the username.
			if (comboBoxLogonMethod.SelectedIndex == 0)
			{
				// ----- SID or username/password logon -----
				labelDomain.Visible = true;
				comboBoxDomain.Visible = true;
				checkBoxChangePassword.Visible = false;

				labelDomain.Enabled = true;

				// ----- change SID -----
				if (!checkBoxIntegrated.Enabled)
				{
					comboBoxDomain.Enabled = true;
				}
				else
				{
					comboBoxDomain.Enabled = false;
				}
				checkBoxIntegrated.Enabled = true;
			}
			else
			{
				// ----- username/password logon -----
				labelDomain.Visible = false;
				comboBoxDomain.Visible = false;

				checkBoxChangePassword.Visible = true;

                // In offline mode the change-password option is shown but cannot be used.
                if (GetXmlConfiguration.OfflineMode)
                {
                    checkBoxChangePassword.Enabled = false;
                }
                else
                {
                    checkBoxChangePassword.Enabled = true;
                }

				checkBoxIntegrated.Enabled = false;
				// If the box was checked, this raises CheckedChanged. SetIntegratedState then runs
				// with index 1 already selected, so it restores the last username and tests both
				// fields.
				checkBoxIntegrated.Checked = false;
			}

			// Integrated login bypasses the username rule. textBoxUser_TextChanged would disable
			// login for the empty username, so the integrated path is taken instead.
			if (checkBoxIntegrated.Checked == true)
            {
                checkBoxIntegrated_CheckedChanged(null, null);
            }
            else
            {
                textBoxUser_TextChanged(null, null);
            }
        }


        private void textBoxPassword_TextChanged(object sender, EventArgs e)
        {
            // In file mode only the password matters, and only when the box is enabled for a local
            // password. Returning here skips the logon-method checks.
            if (GetXmlConfiguration.FileMode)
            {
                if (textBoxPassword.Enabled)
                {
                    if (!string.IsNullOrEmpty(textBoxPassword.Text))
                    {
                        buttonLogin.Enabled = true;
                    }
                    else
                    {
                        buttonLogin.Enabled = false;
                    }
                } 
                
                return;
            }

            // For the SID method (index 0) the password does not affect the login button.
            if (comboBoxLogonMethod.SelectedIndex == 1)
            {
                if (!string.IsNullOrEmpty(textBoxPassword.Text) && !string.IsNullOrEmpty(textBoxUser.Text))
                {
                    buttonLogin.Enabled = true;
                }
                else
                {
                    buttonLogin.Enabled = false;
                }
            }
        }

        private void SetIntegratedState(bool setLastUser)
        {
            // Clearing the text boxes raises their TextChanged handlers, which can disable login.
            // Enabling the button at the end of this branch must come after them.
            if (checkBoxIntegrated.Checked)
            {
                textBoxUser.Enabled = false;
                textBoxUser.Text = string.Empty;
                textBoxPassword.Enabled = false;
                textBoxPassword.Text = string.Empty;
                comboBoxDomain.Enabled = false;
                // The combo is sorted by display text, so index 0 is the first item
                // alphabetically, not necessarily the first entry of m_DomainList. This throws if
                // the combo is empty.
                comboBoxDomain.SelectedIndex = 0; // symbolic domain
                buttonLogin.Enabled = true;
            }
            else
            {
                textBoxUser.Enabled = true;
                textBoxPassword.Enabled = true; 
                if (comboBoxLogonMethod.SelectedIndex == 0)
                {
                    comboBoxDomain.Enabled = true;
                    if (setLastUser)
                    {
                        // initialize domain
                        int i = 0;
                        // Selects the first item whose DnsDomainName equals the saved domain. With
                        // no match, or with no saved domain, the current selection stays.
                        foreach (DsDomainTrust item in comboBoxDomain.Items)
                        {
                            if (item.DnsDomainName.Equals(m_lastLoginDomain))
                            {
                                comboBoxDomain.SelectedIndex = i;
                                break;
                            }
                            i++;
                        }

                        // Assigning the text raises textBoxUser_TextChanged, which also sets the
                        // domain combo's enabled state from the name. The lines below then set the
                        // login button again.
                        textBoxUser.Text = m_lastLoginName;
                        if (String.IsNullOrEmpty(textBoxUser.Text))
                        {
                            buttonLogin.Enabled = false;
                        }
                        else
                        {
                            buttonLogin.Enabled = true;
                        }
                    }
                }
                else
                {
                    if (setLastUser)
                    {
                        textBoxUser.Text = m_lastLoginName;
                    }

                    if (!string.IsNullOrEmpty(textBoxPassword.Text) && !string.IsNullOrEmpty(textBoxUser.Text))
                    {
                        buttonLogin.Enabled = true;
                    }
                    else
                    {
                        buttonLogin.Enabled = false;
                    }
                }
            }
        }

        

        private void fillEnvironmentComboBox()
        {
            // The text box is read-only; the environment changes only by closing the dialog with
            // Retry.
            textBoxEnvironment.Text = GetXmlConfiguration.GetValueAsString("vCCConnection");
        }

		/// <summary>
		/// Public and static, so any combo can be filled from a trust list. Each DsDomainTrust is
		/// shown through its DisplayName property. An empty list makes the final SelectedIndex
		/// assignment throw ArgumentOutOfRangeException, and a null list throws at the foreach.
		/// </summary>
		public static void FillDomainComboBox(ComboBox comboBoxDomain, System.Collections.Generic.List<DsDomainTrust> domainList)
		{
			comboBoxDomain.Items.Clear();

			comboBoxDomain.DisplayMember = "DisplayName";
			foreach (DsDomainTrust domainTrust in domainList)
			{
				comboBoxDomain.Items.Add(domainTrust);
			}

			comboBoxDomain.Refresh();
			comboBoxDomain.SelectedIndex = 0;
		}

        /// <summary>
        /// Get default username, domain and automatic check settings 
        /// from the profile data. 
        /// </summary>
        private void getLastLoginSettings()
        {
			int LastLoginMethodIndex = ProfileData.GetValueAsInt32(ProfileKeys.LoginLastMethodIndex, 0);
			// The password method (1) rules out integrated login. Otherwise the saved flag is
			// used, and integrated login is on when nothing is saved.
			if (LastLoginMethodIndex == 1) 
			{
                // 1 = UserPassword => integrated cannot be true
                checkBoxIntegrated.Checked = false;
			}
			else
			{
				checkBoxIntegrated.Checked = ProfileData.GetValueAsBoolean(ProfileKeys.LoginIntegrated, true);
			}
		
			m_lastLoginName = ProfileData.GetValueAsString(ProfileKeys.LoginLastName); 
			m_lastLoginDomain = ProfileData.GetValueAsString(ProfileKeys.LoginLastDomain); 

			// Setting the index raises SelectedIndexChanged when it differs from the current one.
			// A saved index outside 0..1 throws ArgumentOutOfRangeException.
			comboBoxLogonMethod.SelectedIndex = LastLoginMethodIndex;
			SetIntegratedState(true);
			// Called explicitly so the visibility and button rules run even when setting the index
			// raised no change event.
			comboBoxLogonMethod_SelectedIndexChanged(null, null);
        }

		#region designer code

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout. The constructor later overrides the sizes, visibility and positions set
		/// here. AcceptButton makes Enter trigger login only while the login button is enabled.
		/// </summary>
		private void InitializeComponent()
		{
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.labelLoginMethod = new System.Windows.Forms.Label();
			this.comboBoxLogonMethod = new System.Windows.Forms.ComboBox();
			this.buttonSelectEnvironment = new System.Windows.Forms.Button();
			this.textBoxEnvironment = new System.Windows.Forms.TextBox();
			this.labelEnvironment = new System.Windows.Forms.Label();
			this.checkBoxIntegrated = new System.Windows.Forms.CheckBox();
			this.labelDomain = new System.Windows.Forms.Label();
			this.comboBoxDomain = new System.Windows.Forms.ComboBox();
			this.textBoxPassword = new System.Windows.Forms.TextBox();
			this.textBoxUser = new System.Windows.Forms.TextBox();
			this.labelUsername = new System.Windows.Forms.Label();
			this.labelPassword = new System.Windows.Forms.Label();
			this.buttonLogin = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.labelWelcome = new System.Windows.Forms.Label();
			this.labelLoginMessage = new System.Windows.Forms.Label();
			this.buttonImportLicense = new System.Windows.Forms.Button();
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.labelImportLicense = new System.Windows.Forms.Label();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.checkBoxChangePassword = new System.Windows.Forms.CheckBox();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.checkBoxChangePassword);
			this.groupBox1.Controls.Add(this.labelLoginMethod);
			this.groupBox1.Controls.Add(this.comboBoxLogonMethod);
			this.groupBox1.Controls.Add(this.buttonSelectEnvironment);
			this.groupBox1.Controls.Add(this.textBoxEnvironment);
			this.groupBox1.Controls.Add(this.labelEnvironment);
			this.groupBox1.Controls.Add(this.checkBoxIntegrated);
			this.groupBox1.Controls.Add(this.labelDomain);
			this.groupBox1.Controls.Add(this.comboBoxDomain);
			this.groupBox1.Controls.Add(this.textBoxPassword);
			this.groupBox1.Controls.Add(this.textBoxUser);
			this.groupBox1.Controls.Add(this.labelUsername);
			this.groupBox1.Controls.Add(this.labelPassword);
			this.groupBox1.Location = new System.Drawing.Point(8, 80);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(297, 178);
			this.groupBox1.TabIndex = 2;
			this.groupBox1.TabStop = false;
			// 
			// labelLoginMethod
			// 
			this.labelLoginMethod.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelLoginMethod.Location = new System.Drawing.Point(8, 42);
			this.labelLoginMethod.Name = "labelLoginMethod";
			this.labelLoginMethod.Size = new System.Drawing.Size(80, 23);
			this.labelLoginMethod.TabIndex = 3;
			this.labelLoginMethod.Text = "Security:";
			this.labelLoginMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboBoxLogonMethod
			// 
			this.comboBoxLogonMethod.Cursor = System.Windows.Forms.Cursors.Default;
			this.comboBoxLogonMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxLogonMethod.ItemHeight = 13;
			this.comboBoxLogonMethod.Location = new System.Drawing.Point(88, 44);
			this.comboBoxLogonMethod.Name = "comboBoxLogonMethod";
			this.comboBoxLogonMethod.Size = new System.Drawing.Size(203, 21);
			this.comboBoxLogonMethod.TabIndex = 4;
			this.comboBoxLogonMethod.SelectedIndexChanged += new System.EventHandler(this.comboBoxLogonMethod_SelectedIndexChanged);
			// 
			// buttonSelectEnvironment
			// 
			this.buttonSelectEnvironment.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.buttonSelectEnvironment.Location = new System.Drawing.Point(262, 13);
			this.buttonSelectEnvironment.Name = "buttonSelectEnvironment";
			this.buttonSelectEnvironment.Size = new System.Drawing.Size(29, 23);
			this.buttonSelectEnvironment.TabIndex = 2;
			this.buttonSelectEnvironment.Text = "...";
			this.buttonSelectEnvironment.Click += new System.EventHandler(this.buttonSelectEnvironment_Click);
			// 
			// textBoxEnvironment
			// 
			this.textBoxEnvironment.Location = new System.Drawing.Point(88, 15);
			this.textBoxEnvironment.MaxLength = 255;
			this.textBoxEnvironment.Name = "textBoxEnvironment";
			this.textBoxEnvironment.ReadOnly = true;
			this.textBoxEnvironment.Size = new System.Drawing.Size(168, 20);
			this.textBoxEnvironment.TabIndex = 1;
			this.textBoxEnvironment.TabStop = false;
			// 
			// labelEnvironment
			// 
			this.labelEnvironment.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelEnvironment.Location = new System.Drawing.Point(8, 13);
			this.labelEnvironment.Name = "labelEnvironment";
			this.labelEnvironment.Size = new System.Drawing.Size(80, 23);
			this.labelEnvironment.TabIndex = 0;
			this.labelEnvironment.Text = "Environment:";
			this.labelEnvironment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// checkBoxIntegrated
			// 
			this.checkBoxIntegrated.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.checkBoxIntegrated.Location = new System.Drawing.Point(88, 75);
			this.checkBoxIntegrated.Name = "checkBoxIntegrated";
			this.checkBoxIntegrated.Size = new System.Drawing.Size(104, 19);
			this.checkBoxIntegrated.TabIndex = 5;
			this.checkBoxIntegrated.Text = "Integrated";
			this.checkBoxIntegrated.CheckedChanged += new System.EventHandler(this.checkBoxIntegrated_CheckedChanged);
			// 
			// labelDomain
			// 
			this.labelDomain.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelDomain.Location = new System.Drawing.Point(8, 147);
			this.labelDomain.Name = "labelDomain";
			this.labelDomain.Size = new System.Drawing.Size(80, 23);
			this.labelDomain.TabIndex = 10;
			this.labelDomain.Text = "Domain:";
			this.labelDomain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboBoxDomain
			// 
			this.comboBoxDomain.Cursor = System.Windows.Forms.Cursors.Default;
			this.comboBoxDomain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxDomain.ItemHeight = 13;
			this.comboBoxDomain.Location = new System.Drawing.Point(88, 149);
			this.comboBoxDomain.Name = "comboBoxDomain";
			this.comboBoxDomain.Size = new System.Drawing.Size(203, 21);
			this.comboBoxDomain.Sorted = true;
			this.comboBoxDomain.TabIndex = 11;
			// 
			// textBoxPassword
			// 
			this.textBoxPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.textBoxPassword.Location = new System.Drawing.Point(88, 123);
			this.textBoxPassword.MaxLength = 255;
			this.textBoxPassword.Name = "textBoxPassword";
			this.textBoxPassword.PasswordChar = '*';
			this.textBoxPassword.Size = new System.Drawing.Size(203, 20);
			this.textBoxPassword.TabIndex = 9;
			this.textBoxPassword.TextChanged += new System.EventHandler(this.textBoxPassword_TextChanged);
			// 
			// textBoxUser
			// 
			this.textBoxUser.Location = new System.Drawing.Point(88, 97);
			this.textBoxUser.MaxLength = 255;
			this.textBoxUser.Name = "textBoxUser";
			this.textBoxUser.Size = new System.Drawing.Size(203, 20);
			this.textBoxUser.TabIndex = 7;
			this.textBoxUser.TextChanged += new System.EventHandler(this.textBoxUser_TextChanged);
			// 
			// labelUsername
			// 
			this.labelUsername.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelUsername.Location = new System.Drawing.Point(8, 95);
			this.labelUsername.Name = "labelUsername";
			this.labelUsername.Size = new System.Drawing.Size(80, 23);
			this.labelUsername.TabIndex = 6;
			this.labelUsername.Text = "Username:";
			this.labelUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelPassword
			// 
			this.labelPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelPassword.Location = new System.Drawing.Point(8, 121);
			this.labelPassword.Name = "labelPassword";
			this.labelPassword.Size = new System.Drawing.Size(80, 23);
			this.labelPassword.TabIndex = 8;
			this.labelPassword.Text = "Password:";
			this.labelPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// buttonLogin
			// 
			this.buttonLogin.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.buttonLogin.Location = new System.Drawing.Point(311, 93);
			this.buttonLogin.Name = "buttonLogin";
			this.buttonLogin.Size = new System.Drawing.Size(80, 23);
			this.buttonLogin.TabIndex = 0;
			this.buttonLogin.Text = "OK";
			this.buttonLogin.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.buttonCancel.Location = new System.Drawing.Point(311, 122);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(80, 23);
			this.buttonCancel.TabIndex = 6;
			this.buttonCancel.Text = "Cancel";
			// 
			// labelWelcome
			// 
			this.labelWelcome.AutoSize = true;
			this.labelWelcome.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.labelWelcome.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelWelcome.Location = new System.Drawing.Point(8, 64);
			this.labelWelcome.Name = "labelWelcome";
			this.labelWelcome.Size = new System.Drawing.Size(238, 13);
			this.labelWelcome.TabIndex = 1;
			this.labelWelcome.Text = "Welcome to the prileno Control Center";
			this.labelWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelLoginMessage
			// 
			this.labelLoginMessage.ForeColor = System.Drawing.Color.Red;
			this.labelLoginMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelLoginMessage.Location = new System.Drawing.Point(8, 261);
			this.labelLoginMessage.Name = "labelLoginMessage";
			this.labelLoginMessage.Size = new System.Drawing.Size(361, 20);
			this.labelLoginMessage.TabIndex = 3;
			this.labelLoginMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// buttonImportLicense
			// 
			this.buttonImportLicense.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.buttonImportLicense.Location = new System.Drawing.Point(311, 202);
			this.buttonImportLicense.Name = "buttonImportLicense";
			this.buttonImportLicense.Size = new System.Drawing.Size(80, 23);
			this.buttonImportLicense.TabIndex = 5;
			this.buttonImportLicense.Text = "Import...";
			this.buttonImportLicense.Visible = false;
			this.buttonImportLicense.Click += new System.EventHandler(this.buttonImportLicense_Click);
			// 
			// openFileDialog
			// 
			this.openFileDialog.DefaultExt = "xml";
			this.openFileDialog.Filter = "License files (*.xml)|*.xml|All files (*.*)|*.*";
			this.openFileDialog.RestoreDirectory = true;
			// 
			// labelImportLicense
			// 
			this.labelImportLicense.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.labelImportLicense.Location = new System.Drawing.Point(311, 167);
			this.labelImportLicense.Name = "labelImportLicense";
			this.labelImportLicense.Size = new System.Drawing.Size(90, 32);
			this.labelImportLicense.TabIndex = 4;
			this.labelImportLicense.Text = "Import new license file:";
			this.labelImportLicense.Visible = false;
			// 
			// pictureBox1
			// 
			this.pictureBox1.BackColor = System.Drawing.Color.White;
			this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Top;
			this.pictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.pictureBox1.Location = new System.Drawing.Point(0, 0);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(399, 62);
			this.pictureBox1.TabIndex = 1;
			this.pictureBox1.TabStop = false;
			// 
			// checkBoxChangePassword
			// 
			this.checkBoxChangePassword.AutoSize = true;
			this.checkBoxChangePassword.Location = new System.Drawing.Point(88, 151);
			this.checkBoxChangePassword.Name = "checkBoxChangePassword";
			this.checkBoxChangePassword.Size = new System.Drawing.Size(111, 17);
			this.checkBoxChangePassword.TabIndex = 12;
			this.checkBoxChangePassword.Text = "Change password";
			this.checkBoxChangePassword.UseVisualStyleBackColor = true;
			this.checkBoxChangePassword.Visible = false;
			// 
			// DialogLogin
			// 
			this.AcceptButton = this.buttonLogin;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(399, 283);
			this.Controls.Add(this.labelImportLicense);
			this.Controls.Add(this.buttonImportLicense);
			this.Controls.Add(this.labelLoginMessage);
			this.Controls.Add(this.labelWelcome);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonLogin);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.pictureBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.HelpButton = true;
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(405, 321);
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(405, 192);
			this.Name = "DialogLogin";
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Login";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
    }
}
