/*
 * Builds the evaluation splash dialog for an Enterprise trial licence with a 30-day limit, whose
 * install and last-logon times lie a given number of days in the past. It checks that Continue is
 * enabled inside the limit and disabled after it. OpenForTrialInstalledDaysAgo stores the licence
 * XML in the CoreLicense preference and also writes the parsed licence into ModuleAccessor's
 * private m_License field before creating the dialog.
 */
using System;
using prileno.CommonLib.License;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class DialogSplashEvalTests
    {
        private static DialogSplashEval OpenForTrialInstalledDaysAgo(int days)
        {
            // Local-time ticks a given number of days back; 10 days is within the 30-day limit,
            // while 40 days is 10 days past it.
            long installed = DateTime.Now.AddDays(-days).Ticks;
            string license = "<License><ProductType>Enterprise</ProductType><EvalLicense>true</EvalLicense><ExpireDays>30</ExpireDays>"
                + "<TimeBomb InstallDate=\"" + installed + "\" LastLogonDate=\"" + installed + "\" /></License>";
            ResourcesAccessor.StandardStrings = new StandardResources();
            GetXmlConfiguration.FileMode = true;
            GetXmlConfiguration.RemoteDesktop = true;
            GetPreferences.UpdateConfigValue(PreferencesTypes.CoreLicense.ToString(), license);
            TestModule.SetField("m_License", LicenseHandler.readLicense(license));
            return new DialogSplashEval();
        }

        [Fact]
        public void DialogSplashEval_BlocksContinueOnceTrialExpired()
        {
            using (DialogSplashEval running = OpenForTrialInstalledDaysAgo(10))
            using (DialogSplashEval expired = OpenForTrialInstalledDaysAgo(40))
            {
                // The running dialog closes as soon as it is shown so StartDialog returns; the
                // expired dialog is checked without being started.
                running.Shown += (s, e) => running.Close();
                running.StartDialog();
                Assert.True(running.buttonXContinue.Enabled);
                Assert.False(expired.buttonXContinue.Enabled);
            }
        }
    }
}
