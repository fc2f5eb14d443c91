/*
 * Runs the desktop program under Mono as a child process whose home and configuration folders are
 * in a temporary folder holding an empty settings file. It polls the trace file the program writes
 * and checks that start-up stops at the licence error while the process still waits.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using prileno.vCCCommonLib.Configuration;
using Xunit;

namespace prileno.vCCDesktop.Tests
{
    public class StartTests
    {
        /// <summary>
        /// The README's start in file mode ends at the licence check with the program's message.
        /// </summary>
        [Fact]
        public void Main_InFileMode_EndsAtLicenceCheck()
        {
            string home = Path.Combine(Path.GetTempPath(), "vccstart");
            Directory.CreateDirectory(home);
            // the program lower-cases the trace path it is given and reads options anywhere in it
            string trace = Path.Combine(home, "trace.log");
            File.Delete(trace);
            // file mode: the settings file in the user's configuration folder
            string appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            // The ApplicationData prefix and its separator are cut from SettingsFilePath, and the
            // rest goes under the test's .config folder, which XDG_CONFIG_HOME points to below;
            // SettingsFilePath must begin with that folder.
            string settings = Path.Combine(home, ".config", GetXmlConfiguration.SettingsFilePath.Substring(appData.Length + 1));
            Directory.CreateDirectory(Path.GetDirectoryName(settings));
            File.WriteAllText(settings, "<Settings />");
            ProcessStartInfo start = new ProcessStartInfo("mono", "vCCDesktop.exe /trace:" + trace);
            start.WorkingDirectory = DesktopFixture.Bin;
            start.UseShellExecute = false;
            start.EnvironmentVariables["HOME"] = home;
            start.EnvironmentVariables["XDG_CONFIG_HOME"] = Path.Combine(home, ".config");
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(start))
            {
                string text = string.Empty;
                // There are at most 120 polls of 500 ms, about a minute; "icense" matches both
                // "License" and "license".
                for (int i = 0; i < 120 && !text.Contains("icense"); i++)
                {
                    Thread.Sleep(500);
                    // FileShare.ReadWrite lets the trace be read while the running program holds
                    // it open for writing.
                    if (File.Exists(trace))
                        using (StreamReader reader = new StreamReader(new FileStream(trace, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                            text = reader.ReadToEnd();
                }
                // This is read before Kill, so it shows whether the program was still waiting on
                // its own.
                bool running = !process.HasExited;
                if (running)
                    process.Kill();
                Assert.Contains("Error reading license file", text);
                Assert.True(running, "the licence message waits for the user");
            }
        }
    }
}
