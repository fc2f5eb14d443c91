/*
 * Loads and stores files as binary data keyed by file type and id, through stored procedures on a
 * provider the caller passes in. Each call closes that provider's connection in a finally block,
 * even when it fails.
 */
using System.Data;
using prileno.CommonLib.Provider.Database;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// Files kept in the database (FileData), by type and id.
    /// </summary>
    public static class FilesDb
    {
        /// <summary>
        /// The file as one row (FileId, FileData); no row when there is none.
        /// </summary>
        public static DataSet GetFile(IDbProvider provider, FileTypes fileType, string fileId)
        {
            try
            {
                provider.SetCommand("vConsoleSelectFile");
                provider.AddParameter("@FileType", DbType.Int32, 4, (int)fileType);
                provider.AddParameter("@FileId", DbType.String, 100, fileId);
                // The data set is built before the finally block closes the connection, so it
                // stays usable afterwards.
                return provider.ExecuteDataSet();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        public static void SaveFile(IDbProvider provider, FileTypes fileType, string fileId, byte[] fileData)
        {
            try
            {
                provider.SetCommand("vConsoleSaveFile");
                provider.AddParameter("@FileType", DbType.Int32, 4, (int)fileType);
                provider.AddParameter("@FileId", DbType.String, 100, fileId);
                // The size is the byte count, for example 2048 for a 2048-byte array; a null array
                // is sent with size 0.
                provider.AddParameter("@FileData", DbType.Binary, fileData == null ? 0 : fileData.Length, fileData);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }
    }
}
