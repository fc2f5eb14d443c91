/*
 * xUnit collection fixture that is built once for the vRDDatabase collection. It drops vrd_test on
 * the server named by PRILENO_TEST_DB and recreates it by running the core install scripts and
 * then the vRD ones. After that it switches the configuration to database mode on that database,
 * sets the change log and initializes vSecureIT2 with its standard password.
 */
using System;
using MySqlConnector;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Helper;
using prileno.vSIT2;
using Xunit;

namespace prileno.vRDDatabase.Tests
{
    /// <summary>
    /// A new database vrd_test on the server named by PRILENO_TEST_DB, created through the install
    /// path from the core scripts and the vRD scripts; the configuration points the program at it.
    /// </summary>
    public class DatabaseFixture
    {
        /// <summary>
        /// Run after the core scripts; the list is public so a test can run the same install again
        /// on the filled database.
        /// </summary>
        public static readonly string[] vRDScripts = { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" };

        public DatabaseFixture()
        {
            string server = Environment.GetEnvironmentVariable("PRILENO_TEST_DB");
            if (string.IsNullOrEmpty(server))
            {
                throw new InvalidOperationException("PRILENO_TEST_DB is not set (connection string of the test database on MariaDB)");
            }
            // The database name is cleared so the first connection opens on the server alone,
            // since vrd_test may not exist yet.
            MySqlConnectionStringBuilder builder = new MySqlConnectionStringBuilder(server) { Database = string.Empty };
            using (MySqlConnection connection = new MySqlConnection(builder.ConnectionString))
            {
                connection.Open();
                // Dropping first means each run installs into an empty database.
                new MySqlCommand("DROP DATABASE IF EXISTS vrd_test", connection).ExecuteNonQuery();
            }
            builder.Database = "vrd_test";
            ConnectionString = builder.ConnectionString;
            // The core scripts run before the vRD scripts.
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.sql", "StoredProc.sql" }, true);
            // the install assembly sits beside the tests, not beside the test runner (Application.StartupPath)
            System.Reflection.Assembly.LoadFrom(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(typeof(DatabaseFixture).Assembly.Location), "vRDInstall.dll"));
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, ConnectionString)
                .ExecuteDbScripts(vRDScripts, true);
            // Points the program's configuration at the new database in online database mode.
            GetXmlConfiguration.LoadConfiguration(ConnectionString, "Database");
            GetXmlConfiguration.FileMode = false;
            GetXmlConfiguration.OfflineMode = false;
            ChangeLogAccessor.ChangeLog = new ChangeLogHelper();
            vSecureIT2.InitializeWithStandardPwd();
        }

        public string ConnectionString { get; private set; }
    }

    /// <summary>
    /// xUnit creates one DatabaseFixture for all classes marked with this collection name and
    /// passes it to their constructors; tests in one collection do not run in parallel.
    /// </summary>
    [CollectionDefinition("vRDDatabase")]
    public class DatabaseCollection : ICollectionFixture<DatabaseFixture>
    {
    }
}
