/*
 * Runs integration tests against a MySQL database named cloudadmin_test on the server given by the
 * PRILENO_TEST_DB environment variable. CreateDatabase drops and rebuilds that database from two
 * sets of install scripts, then returns an XML configuration whose single instance points at it.
 * RunOnDatabase passes that configuration and a script to CmdLetTests.Run. The last test instead
 * writes the configuration to a file found through XDG_CONFIG_HOME and drives DataAccessor
 * directly. Every test rebuilds the database first, so two runs at once against one server would
 * drop each other's database.
 */
using System;
using System.IO;
using CloudAdminAPI.DataObjects;
using CloudAdminCommon.Access;
using MySqlConnector;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.User;
using Xunit;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPSModule.Tests
{
    /// <summary>
    /// An environment that is an instance of the program's configuration on a database (cloudadmin_test on
    /// the server of PRILENO_TEST_DB, created with the core and vRD scripts): the items live in the vRD
    /// tables and the changes in the program's change log. Opened behind the licence check as LoginSilent does;
    /// the cmdlet cases run in pwsh as CmdLetTests do.
    /// </summary>
    public class DatabaseEnvironmentTests
    {
        /// <summary>
        /// Creates the database anew and returns the configuration that makes the environment an instance of it.
        /// </summary>
        private static string CreateDatabase(string environment)
        {
            // Database is cleared so the connection opens on the server alone, because
            // cloudadmin_test may not exist yet on a first run.
            var server = new MySqlConnectionStringBuilder(Environment.GetEnvironmentVariable("PRILENO_TEST_DB")) { Database = string.Empty };
            using (var connection = new MySqlConnection(server.ConnectionString))
            {
                connection.Open();
                // IF EXISTS lets a first run, with no database yet, go through, so every run
                // starts from an empty schema.
                new MySqlCommand("DROP DATABASE IF EXISTS cloudadmin_test", connection).ExecuteNonQuery();
            }
            // The install steps and the returned configuration all use this string from here on,
            // so the scripts and the environment reach the same database.
            server.Database = "cloudadmin_test";
            // The core scripts run before the second set, in the order given.
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, server.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.sql", "StoredProc.sql" }, true);
            // The helper for the second script set is named by this assembly, so the assembly is
            // loaded from the test output folder before that helper is asked for.
            System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vRDInstall.dll"));
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, server.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" }, true);
            // Example: CreateDatabase("Test") yields one Instance named Test, with vCCConnection
            // set to Database and the connection string of cloudadmin_test inside vCCDbConnection.
            return "<Configuration><Instance Name=\"" + environment + "\"><vCCConnection>Database</vCCConnection><vCCDbConnection>" +
                server.ConnectionString + "</vCCDbConnection></Instance></Configuration>";
        }

        /// <summary>
        /// Runs the cmdlet script in pwsh (CmdLetTests.Run) on the environment Test as an instance of the database.
        /// </summary>
        private static string RunOnDatabase(string script)
        {
            // Every call rebuilds the database and opens it under the environment name Test.
            return CmdLetTests.Run(script, true, CreateDatabase("Test"));
        }

        [Fact]
        public void PassThroughLogin_RunsInPowerShell()
        {
            // CmdLineArguments is built without arguments, and Login's result is printed after
            // "login:", so the assertion expects a result of 0.
            string output = RunOnDatabase("'login:' + [CloudAdminConsole.Helper.EnvironmentLogin]::Login((New-Object CloudAdminCommon.Helper.CmdLineArguments))");
            Assert.Contains("login:0", output);
        }

        [Fact]
        public void GetRDLogs_ListsTheConnectionsOpenedAndTheLogbook()
        {
            // $c and $f are not assigned in the script, so it relies on them being defined before
            // it runs. BitConverter turns the first four bytes of an item GUID into the integer id
            // that the store provider methods take.
            string output = RunOnDatabase("$s = [prileno.vRDCommonLib.StoreManager]::StoreProvider\n$id = [BitConverter]::ToInt32($c.ItemId.ToByteArray(), 0)\n" +
                "[void]$s.OpenConnection(); $s.AddNewHistoryItem($s.GetConnection($id), $false, 'pc1'); [void]$s.CloseConnection()\n$s.SaveServerLogEntry($id, 0, 'bob', 'disk replaced')\n" +
                "$c2 = New-RDBaseItem -ParentItem $f -Text srv2 -ItemType connection\n$id2 = [BitConverter]::ToInt32($c2.ItemId.ToByteArray(), 0)\n" +
                "$s.SaveServerLogEntry($id2, 0, 'eve', 'patched'); $s.SaveServerLogEntry($id2, 0, 'eve', 'rebooted')\n" +
                "Get-RDLogs -LogType Session | % { 'session:' + $_.ItemName + '|' + $_.Computername + '|' + $_.Action }\n" +
                "Get-RDLogs -LogType Logbook -ItemId $c.ItemId | % { 'logbook:' + $_.Username + '|' + $_.Details }\nGet-RDLogs -LogType Logbook | % { 'all:' + $_.Details }\n" +
                "'folder:' + (Get-RDLogs -LogType Logbook -ItemId $f.ItemId).Count + '|' + (Get-RDLogs -LogType Logbook -ItemId $c.ItemId).Count");
            // The history row written by AddNewHistoryItem appears as a session log with the item
            // name, computer pc1 and the action Connect.
            Assert.Contains("session:srv1|pc1|Connect", output);
            Assert.Contains("logbook:bob|disk replaced", output);
            // Without -ItemId, the logbook lists entries for every item.
            Assert.Contains("all:disk replaced", output);
            // 3 is the entry on $c plus the two on srv2, which is created under $f. So a folder
            // query also counts its connections' entries, while a query on $c counts only its own
            // one.
            Assert.Contains("folder:3|1", output);
        }

        /// <summary>
        /// The script changes TZ and clears TimeZoneInfo's cache, so the pwsh process converts
        /// times as UTC+3 instead of using the zone it started in.
        /// </summary>
        [Fact]
        public void GetRDLogs_ShowsALogbookEntryAtTheLocalTimeItWasMade()
        {
            // The console in a time zone other than the database server's (UTC+3, Etc/GMT-3).
            string output = RunOnDatabase("$env:TZ = 'Etc/GMT-3'; [TimeZoneInfo]::ClearCachedData()\n" +
                "[prileno.vRDCommonLib.StoreManager]::StoreProvider.SaveServerLogEntry([BitConverter]::ToInt32($c.ItemId.ToByteArray(), 0), 0, 'bob', 'x')\n" +
                "Get-RDLogs -LogType Logbook -ItemId $c.ItemId | % { 'minutes:' + [Math]::Round(((Get-Date) - $_.Timestamp).TotalMinutes) }");
            // The entry is written and read back in one run, so a Timestamp shown in local time is
            // under a minute from Get-Date. A UTC time taken as local would be 180 minutes off.
            Assert.Contains("minutes:0", output);
        }

        [Fact]
        public void SecurityGroup_IsKeptAfterAReopen()
        {
            string output = RunOnDatabase("$g = New-Object CloudAdminAPI.Security.SecurityGroup -Property @{ GroupId = [guid]::NewGuid(); Groupname = 'admins' }\n" +
                "[void][CloudAdminCommon.Access.DataAccessor]::SecurityGroupSet($g)\n[void][CloudAdminCommon.Access.DataAccessor]::Initialize()\n" +
                "[CloudAdminCommon.Access.DataAccessor]::SecurityGroupGetAll() | % { 'group:' + $_.Groupname }");
            // Initialize runs between the write and the read, so the group has to come back from
            // the database.
            Assert.Contains("group:admins", output);
        }

        [Fact]
        public void ItemsAndChangeLog_AreThoseOfTheDatabase()
        {
            // A new temporary directory holds the configuration file, and XDG_CONFIG_HOME points
            // there, so Initialize finds the environment Db in it.
            string config = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(Path.Combine(config, "prileno", "vRD2012"));
            File.WriteAllText(Path.Combine(config, "prileno", "vRD2012", "vCCConfiguration.xml"), CreateDatabase("Db"));
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config);
            try
            {
                DataAccessor.StartEnvironment = "Db";
                Assert.True(DataAccessor.Initialize());
                UserLogin.InitPassThrough();
                // The folder is saved before the connection's parent is set and the connection is
                // saved, so the parent row exists first.
                var folder = new BaseItem { ItemId = Guid.NewGuid(), ParentItemId = ConnectionManager.ID_CONNECTIONS_ROOT, NodeTypeId = NodeTypeIds.FolderConnections, Text = "Servers" };
                var connection = new BaseItem { ItemId = Guid.NewGuid(), NodeTypeId = NodeTypeIds.Connection, Text = "srv1" };
                Assert.True(DataAccessor.BaseItemSet(folder));
                connection.ParentItemId = folder.ItemId;
                Assert.True(DataAccessor.BaseItemSet(connection));

                // Clearing the cache forces the reads below to reach the database, so they show
                // the rows were really written there.
                DataAccessor.ClearCache();
                Assert.Equal("srv1", Assert.Single(DataAccessor.BaseItemGetChilds(folder.ItemId)).Text);
                // The query spans all time with the three filters null, and it must hold the
                // Created entry that BaseItemSet logged.
                Assert.Contains(DataAccessor.LogsGet(LogTypes.Change, connection.ItemId, DateTime.MinValue, DateTime.MaxValue, null, null, null), l => l.Action == "Created");
                Assert.True(DataAccessor.BaseItemRemove(folder.ItemId));
                // Removing the folder also removed its connection.
                Assert.Null(DataAccessor.BaseItemGet(connection.ItemId));
            }
            finally
            {
                // The variable and the directory are undone even when an assertion fails, so later
                // tests in this process do not read this configuration.
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", null);
                Directory.Delete(config, true);
            }
        }
    }
}
