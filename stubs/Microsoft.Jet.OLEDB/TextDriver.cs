// Stand-in for the Jet OLE DB text driver (provider Microsoft.Jet.OLEDB.4.0 with "Text" files), which Mono lacks: written from the callers in this program.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Jet.OLEDB
{
    /// <summary>
    /// A folder of text files as a database: "Data Source" names the folder, "Extended Properties"
    /// the character set (CharacterSet=ANSI or Unicode).
    /// </summary>
    public class OleDbConnection : IDisposable
    {
        public OleDbConnection(string connectionString)
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            Folder = (string)builder["Data Source"];
            object properties;
            Encoding = builder.TryGetValue("Extended Properties", out properties) && Regex.IsMatch((string)properties, @"CharacterSet\s*=\s*Unicode", RegexOptions.IgnoreCase)
                ? Encoding.Unicode : Encoding.Default;
        }

        internal string Folder { get; private set; }

        internal Encoding Encoding { get; private set; }

        public void Open()
        {
            if (!Directory.Exists(Folder))
                throw new DirectoryNotFoundException(Folder);
        }

        public void Dispose()
        {
        }
    }

    /// <summary>
    /// "SELECT * FROM [file]": the rows of the file, split as the file's section of schema.ini in
    /// the same folder says (Format=Delimited(x), CSVDelimited or TabDelimited; ColNameHeader;
    /// ColN=Name Type).
    /// </summary>
    public class OleDbCommand : IDisposable
    {
        private readonly string m_CommandText;
        private readonly OleDbConnection m_Connection;

        public OleDbCommand(string commandText, OleDbConnection connection)
        {
            m_CommandText = commandText;
            m_Connection = connection;
        }

        public OleDbDataReader ExecuteReader(CommandBehavior behavior)
        {
            Match select = Regex.Match(m_CommandText, @"^\s*SELECT\s+\*\s+FROM\s+\[(.+)\]\s*$", RegexOptions.IgnoreCase);
            if (!select.Success)
                throw new NotSupportedException(m_CommandText);
            string file = select.Groups[1].Value;

            Dictionary<string, string> schema = ReadSchema(file);
            string format = schema.ContainsKey("format") ? schema["format"] : "CSVDelimited";
            char delimiter = format.Equals("TabDelimited", StringComparison.OrdinalIgnoreCase) ? '\t'
                : format.StartsWith("Delimited(", StringComparison.OrdinalIgnoreCase) ? format[10] : ',';
            bool header = !schema.ContainsKey("colnameheader") || schema["colnameheader"].Equals("True", StringComparison.OrdinalIgnoreCase);

            DataTable table = new DataTable(file);
            for (int i = 1; schema.ContainsKey("col" + i); i++)
                table.Columns.Add(schema["col" + i].Trim().Split(' ')[0], typeof(string));

            bool first = true;
            foreach (string line in File.ReadAllLines(Path.Combine(m_Connection.Folder, file), m_Connection.Encoding))
            {
                if (line.Trim().Length == 0)
                    continue;
                List<string> fields = Split(line, delimiter);
                if (first && header)
                {
                    for (int i = table.Columns.Count; i < fields.Count; i++)
                        table.Columns.Add(fields[i], typeof(string));
                    first = false;
                    continue;
                }
                first = false;
                DataRow row = table.NewRow();
                for (int i = 0; i < fields.Count && i < table.Columns.Count; i++)
                {
                    if (fields[i].Length > 0)
                        row[i] = fields[i];
                }
                table.Rows.Add(row);
            }
            return new OleDbDataReader(table.CreateDataReader());
        }

        /// <summary>
        /// The keys (lower case) of the file's section of schema.ini; lines starting with ';' are
        /// comments.
        /// </summary>
        private Dictionary<string, string> ReadSchema(string file)
        {
            Dictionary<string, string> schema = new Dictionary<string, string>();
            string path = Path.Combine(m_Connection.Folder, "schema.ini");
            if (!File.Exists(path))
                return schema;
            bool inSection = false;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.StartsWith("["))
                    inSection = line.Equals("[" + file + "]", StringComparison.OrdinalIgnoreCase);
                else if (inSection && !line.StartsWith(";") && line.Contains("="))
                    schema[line.Substring(0, line.IndexOf('=')).Trim().ToLowerInvariant()] = line.Substring(line.IndexOf('=') + 1).Trim();
            }
            return schema;
        }

        /// <summary>
        /// Splits a line at the delimiter; a field in double quotes may hold the delimiter, and a
        /// doubled quote stands for one.
        /// </summary>
        private static List<string> Split(string line, char delimiter)
        {
            List<string> fields = new List<string>();
            StringBuilder field = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (quoted)
                {
                    if (c == '"' && i + 1 < line.Length && line[i + 1] == '"')
                        field.Append(line[++i]);
                    else if (c == '"')
                        quoted = false;
                    else
                        field.Append(c);
                }
                else if (c == '"')
                    quoted = true;
                else if (c == delimiter)
                {
                    fields.Add(field.ToString());
                    field.Length = 0;
                }
                else
                    field.Append(c);
            }
            fields.Add(field.ToString());
            return fields;
        }

        public void Dispose()
        {
        }
    }

    /// <summary>
    /// The rows read; an empty field is DBNull.
    /// </summary>
    public class OleDbDataReader : IDisposable
    {
        private readonly DataTableReader m_Reader;

        internal OleDbDataReader(DataTableReader reader)
        {
            m_Reader = reader;
        }

        public bool Read()
        {
            return m_Reader.Read();
        }

        public object this[string name]
        {
            get { return m_Reader[name]; }
        }

        public void Dispose()
        {
            m_Reader.Dispose();
        }
    }
}
