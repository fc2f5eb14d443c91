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
    /// tables and the changes in the program's change log. Opened behind the licence check as LoginSilent does.
    /// </summary>
    public class DatabaseEnvironmentTests
    {
        [Fact]
        public void ItemsAndChangeLog_AreThoseOfTheDatabase()
        {
            var server = new MySqlConnectionStringBuilder(Environment.GetEnvironmentVariable("PRILENO_TEST_DB")) { Database = string.Empty };
            using (var connection = new MySqlConnection(server.ConnectionString))
            {
                connection.Open();
                new MySqlCommand("DROP DATABASE IF EXISTS cloudadmin_test", connection).ExecuteNonQuery();
            }
            server.Database = "cloudadmin_test";
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, server.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.sql", "StoredProc.sql" }, true);
            System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vRDInstall.dll"));
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, server.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" }, true);
            string config = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(Path.Combine(config, "prileno", "vRD2012"));
            File.WriteAllText(Path.Combine(config, "prileno", "vRD2012", "vCCConfiguration.xml"), "<Configuration><Instance Name=\"Db\"><vCCConnection>Database</vCCConnection><vCCDbConnection>" +
                server.ConnectionString + "</vCCDbConnection></Instance></Configuration>");
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config);
            try
            {
                DataAccessor.StartEnvironment = "Db";
                Assert.True(DataAccessor.Initialize());
                UserLogin.InitPassThrough();
                var folder = new BaseItem { ItemId = Guid.NewGuid(), ParentItemId = ConnectionManager.ID_CONNECTIONS_ROOT, NodeTypeId = NodeTypeIds.FolderConnections, Text = "Servers" };
                var connection = new BaseItem { ItemId = Guid.NewGuid(), NodeTypeId = NodeTypeIds.Connection, Text = "srv1" };
                Assert.True(DataAccessor.BaseItemSet(folder));
                connection.ParentItemId = folder.ItemId;
                Assert.True(DataAccessor.BaseItemSet(connection));

                DataAccessor.ClearCache();
                Assert.Equal("srv1", Assert.Single(DataAccessor.BaseItemGetChilds(folder.ItemId)).Text);
                Assert.Contains(DataAccessor.LogsGet(LogTypes.Change, connection.ItemId, DateTime.MinValue, DateTime.MaxValue, null, null, null), l => l.Action == "Created");
                Assert.True(DataAccessor.BaseItemRemove(folder.ItemId));
                Assert.Null(DataAccessor.BaseItemGet(connection.ItemId));
            }
            finally
            {
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", null);
                Directory.Delete(config, true);
            }
        }
    }
}
