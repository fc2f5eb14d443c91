using System;
using prileno.CommonLib.Provider.Database;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// Database access for the loaded instance: its connection string (vCCDbConnection) and a
    /// provider on it.
    /// </summary>
    public static class GetDbProvider
    {
        public static string GetConnectionString()
        {
            return GetXmlConfiguration.GetValueAsString("vCCDbConnection");
        }

        public static IDbProvider GetProvider()
        {
            return new DbProviderSql(GetConnectionString());
        }

        /// <summary>
        /// True when the instance names a database and a connection to it can be opened.
        /// </summary>
        public static bool CheckConnectionString()
        {
            string connectionString = GetConnectionString();
            if (string.IsNullOrEmpty(connectionString) || GetXmlConfiguration.FileMode)
            {
                return false;
            }
            IDbProvider provider = null;
            try
            {
                provider = GetProvider();
                provider.SetCommand("vConsoleGetCurrentDate");
                provider.ExecuteDataSet();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                if (provider != null)
                {
                    provider.CloseConnection();
                }
            }
        }
    }
}
