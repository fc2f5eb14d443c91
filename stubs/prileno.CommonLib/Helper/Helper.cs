// Stand-in for the maker's shared library prileno.CommonLib (data row helpers); written from the callers in this program.
using System;
using System.Collections.Specialized;
using System.Data;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// Typed reads from data rows. A missing column or a database null gives the type's default
    /// (0, false, an empty string, DateTime.MinValue).
    /// </summary>
    public static class Helper
    {
        public static int GetIntFromDataRow(DataRow row, string column)
        {
            object value = GetValue(row, column);
            return value == null ? 0 : Convert.ToInt32(value);
        }

        public static bool GetBooleanFromDataRow(DataRow row, string column)
        {
            object value = GetValue(row, column);
            if (value is string)
            {
                string text = ((string)value).Trim();
                return text == "1" || string.Equals(text, bool.TrueString, StringComparison.OrdinalIgnoreCase);
            }
            return value != null && Convert.ToBoolean(value);
        }

        public static string GetStringFromDataRow(DataRow row, string column)
        {
            object value = GetValue(row, column);
            return value == null ? string.Empty : Convert.ToString(value);
        }

        public static string GetToStringFromDataRow(DataRow row, string column)
        {
            object value = GetValue(row, column);
            return value == null ? string.Empty : value.ToString();
        }

        public static DateTime GetDateTimeFromDataRow(DataRow row, string column)
        {
            object value = GetValue(row, column);
            return value == null ? DateTime.MinValue : Convert.ToDateTime(value);
        }

        public static StringCollection StringCollectionToUpper(StringCollection values)
        {
            StringCollection upper = new StringCollection();
            if (values != null)
            {
                foreach (string value in values)
                {
                    upper.Add(value == null ? null : value.ToUpperInvariant());
                }
            }
            return upper;
        }

        private static object GetValue(DataRow row, string column)
        {
            if (row == null || !row.Table.Columns.Contains(column) || row.IsNull(column))
            {
                return null;
            }
            return row[column];
        }
    }
}
