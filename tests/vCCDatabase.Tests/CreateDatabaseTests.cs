/*
 * Runs vCCDesktop.exe under mono as a child process, twice, against a database named vcc_createdb
 * on the test server. The first run gets /createdb: with a configuration file written into a
 * temporary home folder; it must end within two minutes with exit code 1, and the core
 * vConsoleConfig table must then exist. The second run starts with /dcs: and a trace file; the
 * test polls that file until it mentions the licence or 60 seconds pass, kills the process if it
 * is still running, and then checks the licence error.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using MySqlConnector;
using Xunit;

namespace prileno.vCCDatabase.Tests
{
    public class CreateDatabaseTests
    {
        /// <summary>
        /// The program's silent install (/createdb:) creates the core database of the configuration
        /// file it is given, then stops at the licence check, which the new database can't pass.
        /// </summary>
        [Fact]
        public void CreateDb_CreatesTheCoreDatabaseAndStopsAtTheLicence()
        {
            // The server comes from PRILENO_TEST_DB, but the database name is replaced, so the
            // fixture's database is left alone.
            MySqlConnectionStringBuilder builder = new MySqlConnectionStringBuilder(Environment.GetEnvironmentVariable("PRILENO_TEST_DB"));
            builder.Database = "vcc_createdb";
            // The database entry is cut out of the string, giving a connection to the server
            // alone, since the database is dropped next and may not exist.
            string server = builder.ConnectionString.Replace("Database=vcc_createdb", string.Empty);
            using (MySqlConnection connection = new MySqlConnection(server))
            {
                connection.Open();
                new MySqlCommand("DROP DATABASE IF EXISTS vcc_createdb", connection).ExecuteNonQuery();
            }
            string home = Path.Combine(Path.GetTempPath(), "vcccreatedb");
            Directory.CreateDirectory(home);
            string installFile = Path.Combine(home, "install.xml");
            // A configuration with one instance named Install, whose vCCDbConnection is the new
            // database's connection string.
            File.WriteAllText(installFile, "<vCCConfiguration><Instance Name=\"Install\"><vCCConnection>Install</vCCConnection><vCCDbConnection>"
                + builder.ConnectionString + "</vCCDbConnection></Instance></vCCConfiguration>");

            // The process is started in the test assembly's folder, where vCCDesktop.exe lies
            // beside the test assembly.
            ProcessStartInfo start = new ProcessStartInfo("mono", "vCCDesktop.exe /createdb:" + installFile);
            start.WorkingDirectory = Path.GetDirectoryName(typeof(CreateDatabaseTests).Assembly.Location);
            start.UseShellExecute = false;
            start.EnvironmentVariables["HOME"] = home;
            // Mono's path mapping is turned on for all cases, so the program's backslash and
            // case-differing paths resolve on this system.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(start))
            {
                // WaitForExit returns false if 120000 ms, two minutes, pass without an exit.
                Assert.True(process.WaitForExit(120000), "the silent install ends by itself");
                Assert.Equal(1, process.ExitCode);
            }
            using (MySqlConnection connection = new MySqlConnection(builder.ConnectionString))
            {
                connection.Open();
                // A count of 1 for vConsoleConfig in vcc_createdb shows the core schema was
                // created.
                Assert.Equal(1L, Convert.ToInt64(new MySqlCommand("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = 'vcc_createdb' AND table_name = 'vConsoleConfig'", connection).ExecuteScalar()));
            }

            // the start with that database (/dcs:) connects to it and reaches the licence check
            string trace = Path.Combine(home, "trace.log");
            // An old trace is deleted so the check below reads only this run's output.
            File.Delete(trace);
            // The same start settings are reused with new arguments; the connection string is
            // quoted so it stays one argument.
            start.Arguments = "vCCDesktop.exe \"/dcs:" + builder.ConnectionString + "\" /trace:" + trace;
            using (Process process = Process.Start(start))
            {
                string text = string.Empty;
                // At most 120 polls of 500 ms, 60 seconds; "icense" matches both "License" and
                // "license".
                for (int i = 0; i < 120 && !text.Contains("icense"); i++)
                {
                    Thread.Sleep(500);
                    if (File.Exists(trace))
                        using (StreamReader reader = new StreamReader(new FileStream(trace, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                            text = reader.ReadToEnd();
                }
                if (!process.HasExited)
                    process.Kill();
                Assert.Contains("Error reading license file", text);
            }
        }
    }
}
