/*
 * Creates the shared test database once for every class in the "Database" collection, since xUnit
 * builds one instance of a collection fixture and hands it to each of those classes. The
 * constructor reads the connection string from PRILENO_TEST_DB, drops that database through a
 * server-only connection, and recreates it from the core scripts through the program's install
 * helper. It then loads the program's configuration from that database and turns off file and
 * offline mode.
 */
using System;
using MySqlConnector;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using Xunit;

namespace prileno.vCCDatabase.Tests
{
    /// <summary>
    /// A new database, named by the connection string in PRILENO_TEST_DB, created through the
    /// install path from the core scripts; the configuration points the program at it.
    /// </summary>
    public class DatabaseFixture
    {
        /// <summary>
        /// Script names are joined to the "prileno.vCCCommonLib.sql." prefix within
        /// vCCCommonLib.dll; the module check test runs them into its own database too.
        /// </summary>
        public static readonly string[] CoreScripts = { "Schema.sql", "StoredProc.sql" };

        public DatabaseFixture()
        {
            ConnectionString = Environment.GetEnvironmentVariable("PRILENO_TEST_DB");
            if (string.IsNullOrEmpty(ConnectionString))
            {
                throw new InvalidOperationException("PRILENO_TEST_DB is not set (connection string of the test database on MariaDB)");
            }
            MySqlConnectionStringBuilder server = new MySqlConnectionStringBuilder(ConnectionString);
            string database = server.Database;
            // The database name is cleared so the connection reaches the server alone, because the
            // database may not exist yet.
            server.Database = string.Empty;
            using (MySqlConnection connection = new MySqlConnection(server.ConnectionString))
            {
                connection.Open();
                // The name is quoted in backticks, as MariaDB requires for identifiers holding
                // special characters.
                new MySqlCommand("DROP DATABASE IF EXISTS `" + database + "`", connection).ExecuteNonQuery();
            }
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, ConnectionString)
                .ExecuteDbScripts(CoreScripts, true);
            GetXmlConfiguration.LoadConfiguration(ConnectionString, "Database");
            GetXmlConfiguration.FileMode = false;
            GetXmlConfiguration.OfflineMode = false;
        }

        public string ConnectionString { get; private set; }
    }

    [CollectionDefinition("Database")]
    public class DatabaseCollection : ICollectionFixture<DatabaseFixture>
    {
    }
}
