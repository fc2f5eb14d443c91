using System;
using System.IO;
using System.Reflection;
using System.Text;
using MySqlConnector;
using prileno.CommonLib.ExceptionHandler;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// Installs or updates a module's part of the database from the SQL scripts embedded in its
    /// install assembly. A script runs batch by batch; a line holding only GO ends a batch.
    /// </summary>
    public class InstallDb
    {
        private readonly Assembly m_InstallAssembly;
        private readonly string m_ResourcePrefix;
        private readonly bool m_Silent;
        private readonly string m_AccessUser;
        private readonly string m_ConnectionString;

        private InstallDb(Assembly installAssembly, string resourcePrefix, bool silent, string accessUser, string connectionString)
        {
            m_InstallAssembly = installAssembly;
            m_ResourcePrefix = resourcePrefix;
            m_Silent = silent;
            m_AccessUser = accessUser;
            m_ConnectionString = connectionString;
        }

        /// <summary>
        /// Helper for the scripts that the install assembly (already loaded, or beside the program)
        /// holds under the resource prefix.
        /// </summary>
        public static InstallDb GetStandardInstallHelper(string dllName, string resourcePrefix, bool silent, string accessUser, string connectionString)
        {
            string assemblyName = Path.GetFileNameWithoutExtension(dllName);
            Assembly installAssembly = Array.Find(AppDomain.CurrentDomain.GetAssemblies(), a => a.GetName().Name == assemblyName)
                ?? Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, dllName));
            return new InstallDb(installAssembly, resourcePrefix, silent, accessUser, connectionString);
        }

        /// <summary>
        /// Creates the database when it is missing, runs the scripts in their order and grants the
        /// access user the right to run the procedures. With stopOnError the first failing batch
        /// ends the install with a vCCException; otherwise it is logged and the next one runs.
        /// </summary>
        public void ExecuteDbScripts(string[] scriptNames, bool stopOnError)
        {
            MySqlConnectionStringBuilder server = new MySqlConnectionStringBuilder(m_ConnectionString);
            string database = server.Database;
            server.Database = string.Empty;
            using (MySqlConnection connection = new MySqlConnection(server.ConnectionString))
            {
                connection.Open();
                Execute(connection, "CREATE DATABASE IF NOT EXISTS " + QuoteName(database), stopOnError);
                connection.ChangeDatabase(database);
                foreach (string scriptName in scriptNames)
                {
                    foreach (string batch in ReadBatches(scriptName))
                    {
                        Execute(connection, batch, stopOnError);
                    }
                }
                if (!string.IsNullOrEmpty(m_AccessUser))
                {
                    // An account name can't be a parameter of GRANT, so it is quoted as a literal.
                    Execute(connection, "GRANT EXECUTE ON " + QuoteName(database) + ".* TO '" + MySqlHelper.EscapeString(m_AccessUser) + "'", stopOnError);
                }
            }
        }

        private string[] ReadBatches(string scriptName)
        {
            using (Stream stream = m_InstallAssembly.GetManifestResourceStream(m_ResourcePrefix + scriptName))
            {
                if (stream == null)
                {
                    throw new vCCException(CustomExceptionType.Error, vCCExceptionSource.Database, "Install script not found", m_ResourcePrefix + scriptName);
                }
                StringBuilder script = new StringBuilder();
                using (StreamReader reader = new StreamReader(stream))
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        script.AppendLine(string.Equals(line.Trim(), "GO", StringComparison.OrdinalIgnoreCase) ? "\0" : line);
                    }
                }
                return Array.FindAll(script.ToString().Split('\0'), b => b.Trim().Length > 0);
            }
        }

        private void Execute(MySqlConnection connection, string batch, bool stopOnError)
        {
            try
            {
                using (MySqlCommand command = new MySqlCommand(batch, connection))
                {
                    command.ExecuteNonQuery();
                }
            }
            catch (MySqlException err)
            {
                if (stopOnError)
                {
                    throw new vCCException(CustomExceptionType.Error, err, vCCExceptionSource.Database, "Error installing the database", batch);
                }
                vCCException.LogError(vCCExceptionType.Error, err, vCCExceptionSource.Database, "Error installing the database", batch, !m_Silent);
            }
        }

        private static string QuoteName(string name)
        {
            return "`" + name.Replace("`", "``") + "`";
        }
    }
}
