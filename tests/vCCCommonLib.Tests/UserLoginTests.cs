/*
 * Runs UserLogin.Login in file mode against a settings value, ProtectionInfo, that holds a check
 * text encrypted with the environment password "secret". xUnit builds a new instance of the class
 * for each test, so the constructor sets the static resources, file mode, a temporary profile path
 * and that settings value before every test. Login runs the call with a Windows Forms timer that
 * closes an open form, so a message box shown during the login does not block the test. The first
 * test checks the dialog result and the principal for a wrong and a right password; the second
 * checks the vSecureIT2 key that a Windows SID login leaves behind.
 */
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.User;
using prileno.vSIT2;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class UserLoginTests
    {
        public UserLoginTests()
        {
            ResourcesAccessor.StandardStrings = new StandardResources();
            GetXmlConfiguration.FileMode = true;
            ProfileData.ProfileFilePath = Path.Combine(Path.GetTempPath(), "vCCCommonLib.Tests.profile.xml");
            // the settings file of a password protected environment holds the check text
            // encrypted with the environment password
            vSecureIT2.InitializeWithPwd("secret");
            // The check text is encrypted with the key set on the line before, so
            // InitializeWithPwd must run first; the cipher bytes are stored as Base64.
            GetPreferences.UpdateConfigValue(PreferencesTypes.ProtectionInfo.ToString(), Convert.ToBase64String(vSecureIT2.SetClearTextPassword("MyPwdCheck")));
        }

        private static DialogResult Login(EnvironmentProtection protection, string password)
        {
            string error = string.Empty;
            // a wrong password is told in a message box; it is closed as a user would
            System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 300 };
            closer.Tick += (s, e) =>
            {
                // Only the first open form is closed on each tick (the break stops the loop), and
                // the timer keeps ticking every 300 ms until it is disposed.
                foreach (Form form in Application.OpenForms)
                {
                    form.Close();
                    break;
                }
            };
            closer.Start();
            try
            {
                // The result is the login's dialog result; error is passed by ref, and this helper
                // does not look at it.
                return UserLogin.Login(null, protection, "admin", password, false, 0, null, null, false, ref error);
            }
            finally
            {
                // Disposing stops the timer, so it cannot close a form opened later by another
                // test.
                closer.Dispose();
            }
        }

        [Fact]
        public void Login_FileModePassword_RightAndWrong()
        {
            // Cleared so that the null check after the wrong password cannot see a principal left
            // over from an earlier test.
            Thread.CurrentPrincipal = null;
            Assert.Equal(DialogResult.None, Login(EnvironmentProtection.Password, "wrong"));
            Assert.Null(Thread.CurrentPrincipal as vCCPrincipal);

            Assert.Equal(DialogResult.OK, Login(EnvironmentProtection.Password, "secret"));
            vCCPrincipal principal = Assert.IsType<vCCPrincipal>(Thread.CurrentPrincipal);
            Assert.True(principal.CurrentRole.IsAdministrator);
        }

        [Fact]
        public void Login_FileModeWindowsSid_UsesAccountKey()
        {
            vSecureIT2.Initialize();
            byte[] cipher = vSecureIT2.SetClearTextPassword("data");
            vSecureIT2.InitializeWithStandardPwd();

            Assert.Equal(DialogResult.OK, Login(EnvironmentProtection.WindowsSID, string.Empty));
            Assert.Equal("data", vSecureIT2.GetClearTextPassword(cipher));
            Assert.Equal(Environment.UserName, ((vCCIdentity)Thread.CurrentPrincipal.Identity).Name);
        }
    }
}
