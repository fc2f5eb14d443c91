/*
 * Reads a licence text from a file and checks it with LicenseHandler. Only a licence that verifies
 * is stored through ConfigDb. Any failure along the way ends in false, and an error box is shown
 * only when showMessage is set.
 */
using System;
using System.IO;
using System.Windows.Forms;
using prileno.CommonLib.License;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// Import of a licence file into the configuration.
    /// </summary>
    public static class LicenseHelper
    {
        /// <summary>
        /// Stores the licence of the file when it reads and verifies; false otherwise.
        /// </summary>
        public static bool ImportNewLicenseFromFile(string fileName, bool showMessage)
        {
            try
            {
                string license = File.ReadAllText(fileName);
                // The text is parsed before it is verified. An exception here or in the file read
                // or the update falls to the catch below, whose message adds the exception text.
                LicenseHandler.readLicense(license);
                if (!LicenseHandler.verifyLicense(license))
                {
                    if (showMessage)
                    {
                        MessageBox.Show(GetResources.ResError("LicenseHelper.ImportLicense.Invalid.Text"), GetXmlConfiguration.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    return false;
                }
                ConfigDb.UpdateLicense(license, false);
                return true;
            }
            catch (Exception ex)
            {
                if (showMessage)
                {
                    MessageBox.Show(GetResources.ResError("LicenseHelper.ImportLicense.Error.Text") + Environment.NewLine + ex.Message, GetXmlConfiguration.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return false;
            }
        }
    }
}
