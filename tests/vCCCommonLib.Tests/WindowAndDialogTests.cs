/*
 * Covers two desktop helpers without a database. The first test writes a form's bounds to a
 * temporary profile file through WindowResizer, reads them back, and applies them to a new form
 * through the adjust and screen-check steps. The second adds two stub pages to a
 * DialogWizardTemplate and drives its Next button from the Shown handler; ShowWizard is modal and
 * returns only once the wizard closes. Each stub page's Valid flag decides whether Next may leave
 * it, and its counter records each activation.
 */
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Wizard;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Helper;
using prileno.WinCommonLibC.MultiMonLib;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class WindowAndDialogTests
    {
        [Fact]
        public void WindowResizer_SavesAndRestoresWindowBounds()
        {
            // A separate profile file from the one the login tests use, so the window values are
            // not mixed into the login profile.
            ProfileData.ProfileFilePath = Path.Combine(Path.GetTempPath(), "vCCCommonLib.Tests.window.xml");
            // Manual start position keeps the given bounds, here x 40, y 30, 500 by 400, instead
            // of letting the form be placed automatically.
            using (Form window = new Form { StartPosition = FormStartPosition.Manual, Bounds = new Rectangle(40, 30, 500, 400) })
            {
                // The form is disposed right after saving, so the values read next can only come
                // from the profile.
                WindowResizer.SetWindowPropertiesToProfile(window);
            }
            WindowProperties props = WindowResizer.GetWindowPropertiesFromProfile();
            Assert.Equal(FormWindowState.Normal, props.State);
            Assert.Equal(new Rectangle(40, 30, 500, 400), new Rectangle(props.PosX, props.PosY, props.Width, props.Height));

            // A minimum size of 200 by 150 is below the saved 500 by 400, so the minimum does not
            // change the restored size.
            using (Form restored = new Form { StartPosition = FormStartPosition.Manual, MinimumSize = new Size(200, 150) })
            {
                WindowResizer.AdjustSizeAndSetWindowState(restored, props);
                WindowResizer.CheckForValidScreen(restored, props);
                // A size of 500 by 400 here shows that the saved size survived both the adjust
                // step and the screen check.
                Assert.Equal(new Size(500, 400), restored.DesktopBounds.Size);
            }
        }

        /// <summary>
        /// Stub wizard page: ValidateDetails returns Valid, each activation adds one to Activated,
        /// and the header title is the control's Name.
        /// </summary>
        private class WizardPage : UserControl, IWizardUserControl, IWizardUserControlActivated
        {
            public bool Valid;
            public int Activated;
            public string HeaderTitle { get { return Name; } }
            public string HeaderDescription { get { return string.Empty; } }
            public bool WelcomePage { get { return false; } }
            public bool ValidateDetails() { return Valid; }
            public void UserControlActivated() { Activated++; }
        }

        [Fact]
        public void DialogWizardTemplate_NextValidatesPageAndFinishes()
        {
            ResourcesAccessor.StandardStrings = new StandardResources();
            WizardPage first = new WizardPage { Name = "first" }, second = new WizardPage { Name = "second", Valid = true };
            using (DialogWizardTemplate wizard = new DialogWizardTemplate())
            {
                wizard.AddDetailUserControl(first, 1);
                wizard.AddDetailUserControl(second, 2);
                int activatedWhileInvalid = -1;
                bool backEnabled = false;
                wizard.Shown += (s, e) =>
                {
                    // The first page is still invalid, so this Next must stay on it; an activation
                    // count of 0 for the second page shows that.
                    wizard.buttonNext.PerformClick();
                    activatedWhileInvalid = second.Activated;
                    first.Valid = true;
                    // The first page is now valid, so Next moves to the second page, activates it
                    // once, and enables Back.
                    wizard.buttonNext.PerformClick();
                    backEnabled = wizard.buttonBack.Enabled;
                    // Next on the last, valid page finishes the wizard, which makes ShowWizard
                    // return OK.
                    wizard.buttonNext.PerformClick();
                };
                Assert.Equal(DialogResult.OK, wizard.ShowWizard());
                Assert.Equal(0, activatedWhileInvalid);
                Assert.Equal(1, second.Activated);
                Assert.True(backEnabled);
            }
        }
    }
}
