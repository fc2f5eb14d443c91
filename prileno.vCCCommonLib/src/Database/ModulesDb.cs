/*
 * Reads the lists of custom and deactivated modules, and reads and writes the version of each
 * installed module. Both list methods go through ReadList, which returns an empty list in file
 * mode and otherwise builds one entry per row. The two version methods take an explicit connection
 * string and build a DbProviderSql with it instead of using GetDbProvider, so they can work
 * against a database other than the configured one.
 */
using System.Collections.Generic;
using System.Data;
using prileno.CommonLib.Helper;
using prileno.CommonLib.Provider.Database;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// The modules table: custom module DLLs, deactivated modules and installed module versions.
    /// </summary>
    public static class ModulesDb
    {
        /// <summary>
        /// DLL names of the custom modules (Text).
        /// </summary>
        public static List<ListOfValues> GetCustomModules()
        {
            // The id comes from ModuleId and the text from DllName.
            return ReadList("vConsoleSelectCustomModules", "ModuleId", "DllName");
        }

        /// <summary>
        /// Unique names (licensed) or DLL names (custom) of the deactivated modules (Text).
        /// </summary>
        public static List<ListOfValues> GetDeactivatedModules()
        {
            // The id comes from ModuleId and the text from ModuleName.
            return ReadList("vConsoleSelectDeactivatedModules", "ModuleId", "ModuleName");
        }

        public static void RegisterModuleVersion(ModuleTypes module, string version, string connectionString)
        {
            // Built from the connection string the caller passes, so this method does not check
            // file or offline mode.
            IDbProvider provider = new DbProviderSql(connectionString);
            try
            {
                provider.SetCommand("vConsoleRegisterModuleVersion");
                provider.AddParameter("@ModuleId", DbType.Int32, 4, (int)module);
                provider.AddParameter("@Version", DbType.String, 50, version);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// The version of the module that the database holds, empty when it holds none.
        /// </summary>
        public static string GetModuleVersion(ModuleTypes module, string connectionString)
        {
            IDbProvider provider = new DbProviderSql(connectionString);
            try
            {
                provider.SetCommand("vConsoleSelectModuleVersion");
                provider.AddParameter("@ModuleId", DbType.Int32, 4, (int)module);
                provider.ExecuteReader();
                // Only the first row is read; when there is no row the method returns an empty
                // string rather than null.
                return provider.ReadNextRow() ? provider.GetStringFromReader("Version") : string.Empty;
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Maps each row to a ListOfValues, using idColumn for the int value and textColumn for the
        /// text, in the order the reader returns the rows.
        /// </summary>
        private static List<ListOfValues> ReadList(string procedure, string idColumn, string textColumn)
        {
            List<ListOfValues> list = new List<ListOfValues>();
            // In file mode there is no database, so the empty list is returned without opening a
            // provider.
            if (GetXmlConfiguration.FileMode)
            {
                return list;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand(procedure);
                provider.ExecuteReader();
                while (provider.ReadNextRow())
                {
                    list.Add(new ListOfValues(provider.GetInt32FromReader(idColumn), provider.GetStringFromReader(textColumn)));
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return list;
        }
    }
}
