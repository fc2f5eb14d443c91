// Stand-in for the maker's shared library prileno.CommonLib (SQL Server provider): SQL Server can't be had, so the work is handed on to MySqlConnector against MariaDB.
using System;
using System.Data;
using MySqlConnector;

namespace prileno.CommonLib.Provider.Database
{
    /// <summary>
    /// IDbProvider on MariaDB. Each command calls the MariaDB stored procedure of the same name;
    /// a parameter named @Name binds to the procedure parameter Name. The connection string is
    /// the caller's (server, database, user and password of this machine's MariaDB).
    /// </summary>
    public class DbProviderSql : IDbProvider
    {
        #region Members

        /// <summary>
        /// Timeout of every command in seconds; 0 keeps the default.
        /// </summary>
        public static int SqlCmdTimeOut;

        /// <summary>
        /// Runs stored procedures over one MySqlConnection that Open creates on first use and keeps
        /// until CloseConnection, setting its session time zone once to the local UTC offset (five
        /// hours behind UTC gives "-05:00"). SetCommand builds a fresh command, so parameters go in
        /// after it; Prepare then binds that command to the connection and any begun transaction.
        /// An open reader is disposed before each new command, run or output read, because a
        /// connection serves one reader at a time.
        /// </summary>
        private readonly string m_ConnectionString;
        private MySqlConnection m_Connection;
        private MySqlTransaction m_Transaction;
        private MySqlCommand m_Command;
        private MySqlDataReader m_Reader;
        private DataSet m_DataSet = new DataSet();

        #endregion

        public DbProviderSql(string connectionString)
        {
            m_ConnectionString = connectionString;
        }

        #region Command and parameters

        public void SetCommand(string storedProcedure)
        {
            CloseReader();
            m_Command = new MySqlCommand(storedProcedure) { CommandType = CommandType.StoredProcedure };
            if (SqlCmdTimeOut > 0)
            {
                m_Command.CommandTimeout = SqlCmdTimeOut;
            }
        }

        public void AddParameter(string name, DbType type, int size, object value)
        {
            AddParameter(name, type, size, value, ParameterDirection.Input);
        }

        public void AddParameter(string name, DbType type, int size, object value, ParameterDirection direction)
        {
            MySqlParameter parameter = new MySqlParameter(name, value ?? DBNull.Value) { DbType = type, Size = size, Direction = direction };
            m_Command.Parameters.Add(parameter);
        }

        public void AddParameterLargeText(string name, string value)
        {
            m_Command.Parameters.Add(new MySqlParameter(name, MySqlDbType.LongText) { Value = (object)value ?? DBNull.Value });
        }

        public void ClearAllParameters()
        {
            if (m_Command != null)
            {
                m_Command.Parameters.Clear();
            }
        }

        public object GetOutputParameter(string name)
        {
            CloseReader();
            return m_Command.Parameters[name].Value;
        }

        #endregion

        #region Execution

        public int ExecuteNonQuery()
        {
            return Prepare().ExecuteNonQuery();
        }

        public DataSet ExecuteDataSet()
        {
            m_DataSet = new DataSet();
            using (MySqlDataAdapter adapter = new MySqlDataAdapter(Prepare()))
            {
                adapter.Fill(m_DataSet);
            }
            return m_DataSet;
        }

        public void ClearDataSet()
        {
            m_DataSet = new DataSet();
        }

        public void ExecuteReader()
        {
            m_Reader = Prepare().ExecuteReader();
        }

        public bool ReadNextRow()
        {
            return m_Reader.Read();
        }

        public int GetInt32FromReader(string column)
        {
            object value = m_Reader[column];
            return value == DBNull.Value ? 0 : Convert.ToInt32(value);
        }

        public string GetStringFromReader(string column)
        {
            object value = m_Reader[column];
            return value == DBNull.Value ? string.Empty : Convert.ToString(value);
        }

        public DateTime GetDateTimeFromReader(string column)
        {
            object value = m_Reader[column];
            return value == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(value);
        }

        public void CloseReader()
        {
            if (m_Reader != null)
            {
                m_Reader.Dispose();
                m_Reader = null;
            }
        }

        #endregion

        #region Connection and transaction

        public void BeginTransaction(IsolationLevel isolationLevel)
        {
            m_Transaction = Open().BeginTransaction(isolationLevel);
        }

        public void CommitTransaction()
        {
            m_Transaction.Commit();
            m_Transaction = null;
        }

        public void RollbackTransaction()
        {
            m_Transaction.Rollback();
            m_Transaction = null;
        }

        public void CloseConnection()
        {
            CloseReader();
            if (m_Connection != null)
            {
                m_Connection.Dispose();
                m_Connection = null;
                m_Transaction = null;
            }
        }

        private MySqlConnection Open()
        {
            CloseReader();
            if (m_Connection == null)
            {
                m_Connection = new MySqlConnection(m_ConnectionString);
                m_Connection.Open();
                // SQL Server's GETDATE() is the local time of a server in the program's time zone: so is NOW() here.
                TimeSpan offset = TimeZoneInfo.Local.GetUtcOffset(DateTime.Now);
                var zone = new MySqlCommand("SET time_zone = @zone", m_Connection);
                zone.Parameters.AddWithValue("@zone", (offset < TimeSpan.Zero ? "-" : "+") + offset.ToString(@"hh\:mm"));
                zone.ExecuteNonQuery();
            }
            return m_Connection;
        }

        private MySqlCommand Prepare()
        {
            m_Command.Connection = Open();
            m_Command.Transaction = m_Transaction;
            return m_Command;
        }

        #endregion
    }
}
