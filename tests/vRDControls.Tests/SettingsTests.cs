/*
 * Opens the desktop's preferences dialog through MenuTree.Answer. It sets the CSV delimiter on the
 * application page and the video frame rate on the media page, then accepts the dialog. The test
 * then checks the values ProfileData stores and opens the dialog again to see them shown. Finally
 * it sets the delimiter back to a semicolon.
 */
using System.Linq;
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vRDControls.SettingsTabs;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The module's three preference pages in the desktop's preferences dialog.
    /// </summary>
    public class SettingsTests
    {
        private static T Find<T>(Control page, string name) where T : Control
        {
            // Controls.Find with searchAllChildren true searches nested panels too, and Single
            // fails unless exactly one control has that name.
            return (T)page.Controls.Find(name, true).Single();
        }

        /// <summary>
        /// File mode shows the application and media pages (the permission page is in the
        /// database tests).
        /// </summary>
        [Fact]
        public void PreferencePages_SaveTheirSettingsAndShowThemAgain()
        {
            MenuTree.Open();
            MenuTree.Answer<DialogPreferences>(() => new DialogPreferences().ShowDialog(), dialog =>
            {
                ComboBox delimiter = Find<ComboBox>(DialogTests.All(dialog).OfType<ApplicationSettings>().Single(), "comboBoxDelimiter");
                // The comma entry is picked by its localized display text, not by a fixed index.
                delimiter.SelectedIndex = delimiter.FindStringExact(GetResources.Res("CommonPreferences.ImportExportDelimiter.Comma"));
                Find<NumericUpDown>(DialogTests.All(dialog).OfType<MediaSettings>().Single(), "numericUpDownVideoFPS").Value = 12;
                ((Button)dialog.AcceptButton).PerformClick();
                // Clicking the accept button must close the dialog with OK, which saves the pages.
                Assert.Equal(DialogResult.OK, dialog.DialogResult);
            });

            // the CSV export reads the delimiter the page saves
            Assert.Equal(",", ProfileData.GetValueAsString(ProfileKeys.CsvCharacter, ";"));
            Assert.Equal(12, ProfileData.GetValueAsInt32(ProfileKeys.VideoFPS));

            using (DialogPreferences again = new DialogPreferences())
            {
                // SelectedValue is the delimiter character itself, while the entry's text is the
                // localized name chosen above.
                Assert.Equal(",", Find<ComboBox>(DialogTests.All(again).OfType<ApplicationSettings>().Single(), "comboBoxDelimiter").SelectedValue);
                Assert.Equal(12, Find<NumericUpDown>(DialogTests.All(again).OfType<MediaSettings>().Single(), "numericUpDownVideoFPS").Value);
            }
            // Writes a semicolon delimiter back after the checks.
            ProfileData.SetValue(ProfileKeys.ExportImportDelimiter, ";");
        }
    }
}
