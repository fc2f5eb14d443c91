// Stand-in for Microsoft SQL Server: one client connection in TDS 7.4 ([MS-TDS]): pre-login without
// encryption, login (opens a MariaDB connection with the login's user, password and database), remote
// procedure calls (the MariaDB procedure of the same name runs with the call's parameters; its result
// sets, output parameters and a return status of 0 come back).
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    /// <summary>
    /// One TDS client: reads its requests message by message and answers each with a tabular result.
    /// </summary>
    public class TdsSession
    {
        #region Members

        private const byte RpcRequest = 0x03, TabularResult = 0x04, Attention = 0x06, Login7 = 0x10, PreLogin = 0x12;
        private const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;

        /// <summary>The collation of every character value: SQL_Latin1_General_CP1_CI_AS.</summary>
        private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        private static int s_LastSpid = 50;

        private readonly TcpClient m_Client;
        private readonly NetworkStream m_Stream;
        private readonly IPEndPoint m_MariaDb;
        private readonly int m_Spid;
        private int m_PacketSize = 4096;
        private MySqlConnection m_Connection;

        /// <summary>Kinds of the values this server sends: int, bigint, datetime, nvarchar(max).</summary>
        private enum Kind { Int, BigInt, DateTime, Text }

        #endregion

        public TdsSession(TcpClient client, IPEndPoint mariaDb)
        {
            m_Client = client;
            m_Stream = client.GetStream();
            m_MariaDb = mariaDb;
            m_Spid = System.Threading.Interlocked.Increment(ref s_LastSpid);
        }

        /// <summary>Answers the client's messages until it disconnects or its login fails.</summary>
        public void Run()
        {
            try
            {
                byte type;
                byte[] message;
                while ((message = ReadMessage(out type)) != null)
                {
                    MemoryStream tokens = new MemoryStream();
                    BinaryWriter writer = new BinaryWriter(tokens, Encoding.Unicode);
                    switch (type)
                    {
                        case PreLogin:
                            WritePreLoginResponse(writer);
                            break;
                        case Login7:
                            if (!Login(message, writer))
                            {
                                WriteMessage(tokens.ToArray());
                                return;
                            }
                            break;
                        case RpcRequest:
                            Call(message, writer);
                            break;
                        case Attention:
                            WriteDone(writer, 0xFD, DoneAttention, 0);
                            break;
                        default:
                            // SQL batches (message type 1) also come here and get this error, so
                            // remote procedure calls are the only requests that run; SQL Server
                            // runs batches as well.
                            WriteError(writer, 50000, "The SQL Server stand-in takes no request of type " + type, string.Empty);
                            WriteDone(writer, 0xFD, DoneError, 0);
                            break;
                    }
                    WriteMessage(tokens.ToArray());
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                if (m_Connection != null)
                {
                    m_Connection.Dispose();
                }
                m_Client.Close();
            }
        }

        #region Packets

        /// <summary>The payload of the next message (all its packets), or null when the client has gone.</summary>
        private byte[] ReadMessage(out byte type)
        {
            MemoryStream payload = new MemoryStream();
            byte[] header = new byte[8];
            type = 0;
            do
            {
                if (!ReadFully(header, 8))
                {
                    return null;
                }
                type = header[0];
                byte[] data = new byte[(header[2] << 8 | header[3]) - 8];
                if (!ReadFully(data, data.Length))
                {
                    return null;
                }
                payload.Write(data, 0, data.Length);
            }
            while ((header[1] & 0x01) == 0);
            return payload.ToArray();
        }

        private bool ReadFully(byte[] buffer, int count)
        {
            int read = 0;
            while (read < count)
            {
                int n = m_Stream.Read(buffer, read, count - read);
                if (n == 0)
                {
                    return false;
                }
                read += n;
            }
            return true;
        }

        /// <summary>Sends a tabular result in packets of the negotiated size.</summary>
        private void WriteMessage(byte[] payload)
        {
            int chunk = m_PacketSize - 8;
            byte packetId = 1;
            int offset = 0;
            do
            {
                int length = Math.Min(chunk, payload.Length - offset);
                bool last = offset + length >= payload.Length;
                byte[] packet = new byte[length + 8];
                packet[0] = TabularResult;
                packet[1] = (byte)(last ? 0x01 : 0x00);
                packet[2] = (byte)((length + 8) >> 8);
                packet[3] = (byte)(length + 8);
                packet[4] = (byte)(m_Spid >> 8);
                packet[5] = (byte)m_Spid;
                packet[6] = packetId++;
                Buffer.BlockCopy(payload, offset, packet, 8, length);
                m_Stream.Write(packet, 0, packet.Length);
                offset += length;
            }
            while (offset < payload.Length);
        }

        #endregion

        #region Pre-login and login

        /// <summary>Version 11.0, encryption not supported, no instance name, no MARS.</summary>
        private static void WritePreLoginResponse(BinaryWriter writer)
        {
            byte[][] options = { new byte[] { 11, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, null, new byte[] { 0 } };
            int offset = 4 * 5 + 1;
            for (byte option = 0; option < options.Length; option++)
            {
                if (options[option] == null)
                {
                    continue;
                }
                writer.Write(option);
                writer.Write(new byte[] { (byte)(offset >> 8), (byte)offset, 0, (byte)options[option].Length });
                offset += options[option].Length;
            }
            writer.Write((byte)0xFF);
            foreach (byte[] data in options)
            {
                if (data != null)
                {
                    writer.Write(data);
                }
            }
        }

        /// <summary>
        /// Opens the MariaDB connection for the login's user, password and database; answers with the
        /// login acknowledgement, or with SQL Server's login failure (18456) when MariaDB refuses.
        /// </summary>
        private bool Login(byte[] message, BinaryWriter writer)
        {
            m_PacketSize = BitConverter.ToInt32(message, 8);
            string user = LoginField(message, 40);
            string database = LoginField(message, 68);
            byte[] password = new byte[BitConverter.ToUInt16(message, 46) * 2];
            Buffer.BlockCopy(message, BitConverter.ToUInt16(message, 44), password, 0, password.Length);
            for (int i = 0; i < password.Length; i++)
            {
                int b = password[i] ^ 0xA5;
                password[i] = (byte)((b << 4 | b >> 4) & 0xFF);
            }
            MySqlConnectionStringBuilder mariaDb = new MySqlConnectionStringBuilder
            {
                Server = m_MariaDb.Address.ToString(),
                Port = (uint)m_MariaDb.Port,
                UserID = user,
                Password = Encoding.Unicode.GetString(password),
                Database = database
            };
            try
            {
                m_Connection = new MySqlConnection(mariaDb.ConnectionString);
                m_Connection.Open();
            }
            catch (MySqlException ex)
            {
                m_Connection = null;
                WriteError(writer, 18456, "Login failed for user '" + user + "'. " + ex.Message, string.Empty);
                WriteDone(writer, 0xFD, DoneError, 0);
                return false;
            }
            // When the login names no database, this reports a change to an empty name and MariaDB
            // is left with no current database, where SQL Server reports the login's default
            // database.
            WriteEnvChange(writer, 1, database, "master");
            WriteToken(writer, 0xE3, w =>
            {
                w.Write((byte)7);
                w.Write((byte)Collation.Length);
                w.Write(Collation);
                w.Write((byte)0);
            });
            WriteEnvChange(writer, 4, m_PacketSize.ToString(CultureInfo.InvariantCulture), "4096");
            WriteToken(writer, 0xAD, w =>
            {
                w.Write((byte)1);
                // TDS 7.4 is acknowledged whatever version the login asked for, while SQL Server
                // answers with the highest version both sides support.
                w.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
                WriteBVarChar(w, "Microsoft SQL Server");
                w.Write(new byte[] { 11, 0, 0, 0 });
            });
            WriteDone(writer, 0xFD, 0, 0);
            return true;
        }

        private static string LoginField(byte[] message, int at)
        {
            return Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, at), BitConverter.ToUInt16(message, at + 2) * 2);
        }

        #endregion

        #region Requests

        /// <summary>
        /// Runs the named procedure (its schema prefix left off) on MariaDB with the call's parameters
        /// (by-reference ones as InputOutput) and sends its result sets, the return status 0, the
        /// output parameters and the end of the call.
        /// </summary>
        private void Call(byte[] message, BinaryWriter writer)
        {
            int position = BitConverter.ToInt32(message, 0);
            ushort nameLength = BitConverter.ToUInt16(message, position);
            position += 2;
            // A call by procedure id gets error 2812 here, though SQL Server runs it; SqlClient
            // calls sp_executesql and sp_prepexec, for example, by id.
            if (nameLength == 0xFFFF)
            {
                WriteError(writer, 2812, "The SQL Server stand-in calls procedures by name only", string.Empty);
                WriteDone(writer, 0xFE, DoneError, 0);
                return;
            }
            string name = Encoding.Unicode.GetString(message, position, nameLength * 2);
            position += nameLength * 2 + 2;
            // The schema and database parts are dropped, so "[dbo].[GetUsers]" becomes
            // "[GetUsers]" after the last dot and then "GetUsers" once the brackets are trimmed;
            // dbo.GetUsers and other.GetUsers therefore run the same MariaDB procedure, where SQL
            // Server keeps them apart.
            string procedure = name.Substring(name.LastIndexOf('.') + 1).Trim('[', ']');

            List<MySqlParameter> outputs = new List<MySqlParameter>();
            List<Kind> outputKinds = new List<Kind>();
            long start = writer.BaseStream.Position;
            try
            {
                using (MySqlCommand command = new MySqlCommand(procedure, m_Connection) { CommandType = CommandType.StoredProcedure })
                {
                    while (position < message.Length && message[position] != 0x80 && message[position] != 0xFF)
                    {
                        string parameterName = Encoding.Unicode.GetString(message, position + 1, message[position] * 2);
                        position += 1 + message[position] * 2;
                        bool byReference = (message[position++] & 0x01) != 0;
                        Kind kind;
                        MySqlParameter parameter = new MySqlParameter(parameterName, ReadValue(message, ref position, out kind));
                        command.Parameters.Add(parameter);
                        if (byReference)
                        {
                            parameter.Direction = ParameterDirection.InputOutput;
                            outputs.Add(parameter);
                            outputKinds.Add(kind);
                        }
                    }
                    int affected = WriteResults(command, writer);
                    // The return status is always 0, whatever the MariaDB procedure did; SQL
                    // Server sends the value of the procedure's RETURN statement.
                    writer.Write((byte)0x79);
                    writer.Write(0);
                    for (int i = 0; i < outputs.Count; i++)
                    {
                        object value = outputs[i].Value;
                        Kind kind = value == null || value is DBNull ? outputKinds[i] : KindOf(value.GetType());
                        writer.Write((byte)0xAC);
                        writer.Write((ushort)i);
                        WriteBVarChar(writer, outputs[i].ParameterName);
                        writer.Write((byte)0x01);
                        WriteColumnType(writer, kind);
                        WriteValue(writer, kind, value);
                    }
                    WriteDone(writer, 0xFE, (ushort)(affected >= 0 ? DoneCount : 0), affected);
                }
            }
            catch (Exception ex)
            {
                writer.BaseStream.SetLength(start);
                // MariaDB's own error number goes out as the SQL Server error number, so a client
                // looking for SQL Server numbers sees MariaDB's instead, such as 1062 rather than
                // 2627 for a duplicate key.
                WriteError(writer, ex is MySqlException ? ((MySqlException)ex).Number : 50000, ex.Message, procedure);
                WriteDone(writer, 0xFE, DoneError, 0);
            }
        }

        /// <summary>
        /// Sends each result set of the command (column metadata, rows, and a done-in-procedure token
        /// with its row count); returns the rows the command changed (-1 for none).
        /// </summary>
        private static int WriteResults(MySqlCommand command, BinaryWriter writer)
        {
            using (MySqlDataReader reader = command.ExecuteReader())
            {
                do
                {
                    if (reader.FieldCount == 0)
                    {
                        continue;
                    }
                    Kind[] kinds = new Kind[reader.FieldCount];
                    writer.Write((byte)0x81);
                    writer.Write((ushort)kinds.Length);
                    for (int i = 0; i < kinds.Length; i++)
                    {
                        kinds[i] = KindOf(reader.GetFieldType(i));
                        WriteColumnType(writer, kinds[i]);
                        WriteBVarChar(writer, reader.GetName(i));
                    }
                    long rows = 0;
                    while (reader.Read())
                    {
                        writer.Write((byte)0xD1);
                        for (int i = 0; i < kinds.Length; i++)
                        {
                            WriteValue(writer, kinds[i], reader.GetValue(i));
                        }
                        rows++;
                    }
                    WriteDone(writer, 0xFF, DoneMore | DoneCount, rows);
                }
                while (reader.NextResult());
                return reader.RecordsAffected;
            }
        }

        #endregion

        #region Values

        /// <summary>Reads a parameter's type and value (int and nvarchar, as SqlClient sends them).</summary>
        private static object ReadValue(byte[] message, ref int position, out Kind kind)
        {
            byte type = message[position++];
            if (type == 0x26)
            {
                int length = message[position + 1];
                position += 2;
                kind = message[position - 2] == 8 ? Kind.BigInt : Kind.Int;
                object value = length == 0 ? DBNull.Value : length == 1 ? message[position] : length == 2 ? BitConverter.ToInt16(message, position)
                    : length == 4 ? BitConverter.ToInt32(message, position) : (object)BitConverter.ToInt64(message, position);
                position += length;
                return value;
            }
            // Only intn (0x26), nvarchar and nchar parameters are read; any other type, such as
            // bit, datetime, decimal or varbinary, fails the whole call with this error, though
            // SQL Server takes them.
            if (type != 0xE7 && type != 0xEF)
            {
                throw new NotSupportedException(string.Format(CultureInfo.InvariantCulture, "The SQL Server stand-in takes no parameter of type 0x{0:X2}", type));
            }
            kind = Kind.Text;
            ushort maximum = BitConverter.ToUInt16(message, position);
            position += 2 + Collation.Length;
            if (maximum != 0xFFFF)
            {
                ushort length = BitConverter.ToUInt16(message, position);
                position += 2;
                if (length == 0xFFFF)
                {
                    return DBNull.Value;
                }
                position += length;
                return Encoding.Unicode.GetString(message, position - length, length);
            }
            // a value of nvarchar(max): its total length, then chunks up to one of length 0
            ulong total = BitConverter.ToUInt64(message, position);
            position += 8;
            if (total == ulong.MaxValue)
            {
                return DBNull.Value;
            }
            MemoryStream text = new MemoryStream();
            int chunk;
            while ((chunk = BitConverter.ToInt32(message, position)) != 0)
            {
                text.Write(message, position + 4, chunk);
                position += 4 + chunk;
            }
            position += 4;
            return Encoding.Unicode.GetString(text.ToArray());
        }

        private static Kind KindOf(Type type)
        {
            if (type == typeof(int) || type == typeof(short) || type == typeof(ushort) || type == typeof(sbyte) || type == typeof(byte))
            {
                return Kind.Int;
            }
            if (type == typeof(long) || type == typeof(uint) || type == typeof(ulong))
            {
                return Kind.BigInt;
            }
            // Decimal, double, bool and every other field type go out as nvarchar(max) text, so
            // the client gets strings where SQL Server would send those types.
            return type == typeof(DateTime) ? Kind.DateTime : Kind.Text;
        }

        /// <summary>User type, flags (nullable) and TYPE_INFO of a column or output parameter.</summary>
        private static void WriteColumnType(BinaryWriter writer, Kind kind)
        {
            writer.Write(0);
            writer.Write((ushort)0x0001);
            switch (kind)
            {
                case Kind.Int:
                    writer.Write(new byte[] { 0x26, 4 });
                    break;
                case Kind.BigInt:
                    writer.Write(new byte[] { 0x26, 8 });
                    break;
                case Kind.DateTime:
                    writer.Write(new byte[] { 0x6F, 8 });
                    break;
                default:
                    writer.Write(new byte[] { 0xE7, 0xFF, 0xFF });
                    writer.Write(Collation);
                    break;
            }
        }

        private static void WriteValue(BinaryWriter writer, Kind kind, object value)
        {
            bool isNull = value == null || value is DBNull;
            switch (kind)
            {
                case Kind.Int:
                case Kind.BigInt:
                    writer.Write((byte)(isNull ? 0 : kind == Kind.Int ? 4 : 8));
                    if (!isNull && kind == Kind.Int)
                    {
                        writer.Write(Convert.ToInt32(value, CultureInfo.InvariantCulture));
                    }
                    else if (!isNull)
                    {
                        writer.Write(Convert.ToInt64(value, CultureInfo.InvariantCulture));
                    }
                    break;
                case Kind.DateTime:
                    writer.Write((byte)(isNull ? 0 : 8));
                    if (!isNull)
                    {
                        // days since 1900-01-01 and the time of day in 1/300 seconds
                        DateTime time = (DateTime)value;
                        writer.Write((time.Date - new DateTime(1900, 1, 1)).Days);
                        writer.Write((uint)Math.Min(time.TimeOfDay.Ticks * 300 / TimeSpan.TicksPerSecond, 25919999));
                    }
                    break;
                default:
                    if (isNull)
                    {
                        writer.Write(ulong.MaxValue);
                        break;
                    }
                    byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture));
                    writer.Write((ulong)text.Length);
                    if (text.Length > 0)
                    {
                        writer.Write(text.Length);
                        writer.Write(text);
                    }
                    writer.Write(0);
                    break;
            }
        }

        #endregion

        #region Tokens

        private static void WriteToken(BinaryWriter writer, byte token, Action<BinaryWriter> body)
        {
            MemoryStream data = new MemoryStream();
            body(new BinaryWriter(data, Encoding.Unicode));
            writer.Write(token);
            writer.Write((ushort)data.Length);
            writer.Write(data.ToArray());
        }

        private static void WriteEnvChange(BinaryWriter writer, byte type, string newValue, string oldValue)
        {
            WriteToken(writer, 0xE3, w =>
            {
                w.Write(type);
                WriteBVarChar(w, newValue);
                WriteBVarChar(w, oldValue);
            });
        }

        private static void WriteError(BinaryWriter writer, int number, string text, string procedure)
        {
            WriteToken(writer, 0xAA, w =>
            {
                w.Write(number);
                w.Write((byte)1);
                w.Write((byte)(number == 18456 ? 14 : 16));
                w.Write((ushort)text.Length);
                w.Write(Encoding.Unicode.GetBytes(text));
                WriteBVarChar(w, "SqlServerStandIn");
                WriteBVarChar(w, procedure);
                w.Write(0);
            });
        }

        private static void WriteDone(BinaryWriter writer, byte token, ushort status, long rows)
        {
            writer.Write(token);
            writer.Write(status);
            writer.Write((ushort)(token == 0xFF ? 0xC1 : 0));
            writer.Write(rows);
        }

        private static void WriteBVarChar(BinaryWriter writer, string value)
        {
            writer.Write((byte)value.Length);
            writer.Write(Encoding.Unicode.GetBytes(value));
        }

        #endregion
    }
}
