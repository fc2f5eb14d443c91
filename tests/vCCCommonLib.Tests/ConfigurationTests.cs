/*
 * Exercises preferences in file mode. The test writes a small settings XML to the temp folder,
 * points GetXmlConfiguration at it, and sets FileMode from the vCCDbConnection value the load
 * produced. GetPreferences then reads the licence and protection mode from that file, a value
 * saved through ConfigDb is read back after a reload, and once the file is deleted the reload
 * reports false. The finally clears the customized path so later tests do not read this file.
 */
using System.IO;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class ConfigurationTests
    {
        [Fact]
        public void FileMode_ReadsAndWritesPreferencesOfSettingsFile()
        {
            string settings = Path.Combine(Path.GetTempPath(), "vCCCommonLib.Tests.settings.xml");
            File.WriteAllText(settings, "<vCCSettings><CoreLicense>licence text</CoreLicense><ProtectionMode>2</ProtectionMode></vCCSettings>");
            GetXmlConfiguration.CustomizedSettingsFilePath = settings;
            GetXmlConfiguration.LoadConfiguration("Offline", Path.GetFileName(settings));
            // FileMode is derived from the loaded value rather than set directly, and the first
            // assert expects that value to be "Offline".
            GetXmlConfiguration.FileMode = GetXmlConfiguration.GetValueAsString("vCCDbConnection") == "Offline";
            try
            {
                Assert.True(GetXmlConfiguration.FileMode);
                Assert.True(GetPreferences.LoadConfigurationFromDatabase());
                Assert.Equal("licence text", GetPreferences.GetValueAsString(PreferencesTypes.LICENSE_KEY));
                Assert.Equal(2, GetPreferences.GetValueAsInt32(PreferencesTypes.ProtectionMode));

                // Saved as a User-page preference and visible only after
                // LoadConfigurationFromDatabase reloads the preferences.
                ConfigDb.SaveConfigurationValue(PreferencesTypes.ProtectionInfo, "check", PreferencesPageTypes.User);
                Assert.True(GetPreferences.LoadConfigurationFromDatabase());
                Assert.Equal("check", GetPreferences.GetValueAsString(PreferencesTypes.ProtectionInfo));

                // Without the file the next load is expected to return false rather than throw.
                File.Delete(settings);
                Assert.False(GetPreferences.LoadConfigurationFromDatabase());
            }
            finally
            {
                GetXmlConfiguration.CustomizedSettingsFilePath = string.Empty;
            }
        }
    }
}
