// Stand-in for the maker's shared library prileno.CommonLib (database provider interface); written from the callers in this program.
using System;
using System.Data;

namespace prileno.CommonLib.Provider.Database
{
    /// <summary>
    /// One database connection that runs one stored procedure at a time: SetCommand names the
    /// procedure, AddParameter fills its parameters, an Execute method runs it. The connection
    /// opens on first use and stays open until CloseConnection.
    /// </summary>
    public interface IDbProvider
    {
        /// <summary>Starts a new call of the stored procedure, with no parameters.</summary>
        void SetCommand(string storedProcedure);

        void AddParameter(string name, DbType type, int size, object value);

        void AddParameter(string name, DbType type, int size, object value, ParameterDirection direction);

        void AddParameterLargeText(string name, string value);

        void ClearAllParameters();

        /// <summary>Runs the procedure; returns the number of rows it changed.</summary>
        int ExecuteNonQuery();

        /// <summary>Runs the procedure; every result set is one table (Table, Table1, ...).</summary>
        DataSet ExecuteDataSet();

        void ClearDataSet();

        /// <summary>Runs the procedure and keeps a reader on its rows; see ReadNextRow.</summary>
        void ExecuteReader();

        bool ReadNextRow();

        int GetInt32FromReader(string column);

        string GetStringFromReader(string column);

        DateTime GetDateTimeFromReader(string column);

        void CloseReader();

        /// <summary>Value of an output parameter after the procedure ran.</summary>
        object GetOutputParameter(string name);

        void BeginTransaction(IsolationLevel isolationLevel);

        void CommitTransaction();

        void RollbackTransaction();

        void CloseConnection();
    }
}
