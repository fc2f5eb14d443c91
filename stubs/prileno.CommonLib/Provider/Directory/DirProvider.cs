// Stand-in for the maker's shared library prileno.CommonLib (LDAP directory access): searches a small directory held in memory, read from LDIF.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;

namespace prileno.CommonLib.Provider.Directory
{
    /// <summary>
    /// Searches the entries of one directory with LDAP filters ((attr=value) with * wildcards,
    /// (attr=*), &amp;, | and !, names and values compared ignoring case) and walks the results:
    /// SearchDirObject positions on the first one, SetNextSearchObject moves on.
    /// </summary>
    public class DirProvider
    {
        private readonly List<Entry> m_Entries = new List<Entry>();
        private List<Entry> m_Results = new List<Entry>();
        private int m_Current;

        /// <summary>One directory object: its distinguished name and its attribute values (string or byte[]).</summary>
        private class Entry
        {
            public string Dn;
            public readonly Dictionary<string, List<object>> Attributes = new Dictionary<string, List<object>>(StringComparer.OrdinalIgnoreCase);
        }

        internal DirProvider(string[] ldifLines)
        {
            Entry entry = null;
            // LDIF continues a long value on the next line when that line starts with a space;
            // this reader does not join such lines, so each line has to hold a whole name: value
            // pair.
            foreach (string line in ldifLines)
            {
                if (line.Trim().Length == 0)
                {
                    entry = null;
                    continue;
                }
                if (line.StartsWith("#"))
                {
                    continue;
                }
                int colon = line.IndexOf(':');
                string name = line.Substring(0, colon).Trim();
                bool base64 = colon + 1 < line.Length && line[colon + 1] == ':';
                string text = line.Substring(colon + (base64 ? 2 : 1)).Trim();
                object value = base64 ? (object)Convert.FromBase64String(text) : text;
                if (name.Equals("dn", StringComparison.OrdinalIgnoreCase))
                {
                    entry = new Entry { Dn = text };
                    m_Entries.Add(entry);
                    continue;
                }
                List<object> values;
                if (!entry.Attributes.TryGetValue(name, out values))
                {
                    entry.Attributes[name] = values = new List<object>();
                }
                values.Add(value);
            }
        }

        #region Search

        /// <summary>
        /// Searches below searchBase and returns the number of objects found.
        /// </summary>
        public int SearchDirObject(string filter, string searchBase, DirSearchType searchType, string[] properties, bool cacheResults)
        {
            // An LDAP search returns only the attributes named in its request; this stub never
            // reads properties or cacheResults, so every attribute of a found entry stays readable
            // afterwards.
            string filterText = filter.Trim();
            if (!filterText.StartsWith("("))
            {
                filterText = "(" + filterText + ")";
            }
            string baseDn = NormalizeDn(searchBase);
            m_Results = new List<Entry>();
            foreach (Entry entry in m_Entries)
            {
                string dn = NormalizeDn(entry.Dn);
                bool inScope = searchType == DirSearchType.Base ? dn == baseDn
                    : searchType == DirSearchType.OneLevel ? ParentDn(dn) == baseDn
                    : dn == baseDn || dn.EndsWith("," + baseDn);
                int position = 0;
                if (inScope && Matches(entry, filterText, ref position))
                {
                    m_Results.Add(entry);
                }
            }
            m_Current = 0;
            return m_Results.Count;
        }

        public bool SetNextSearchObject()
        {
            m_Current++;
            return m_Current < m_Results.Count;
        }

        public string GetStringForSearchObject(string property)
        {
            List<object> values = Values(property);
            return values == null ? string.Empty : AsString(values[0]);
        }

        /// <summary>The first value as bytes, or null when the object has no such attribute.</summary>
        public byte[] GetByteArrayForSearchObject(string property)
        {
            List<object> values = Values(property);
            if (values == null)
            {
                return null;
            }
            return values[0] as byte[] ?? Encoding.UTF8.GetBytes((string)values[0]);
        }

        public StringCollection GetStringCollectionForSearchObject(string property)
        {
            StringCollection collection = new StringCollection();
            List<object> values = Values(property);
            if (values != null)
            {
                foreach (object value in values)
                {
                    collection.Add(AsString(value));
                }
            }
            return collection;
        }

        #endregion

        #region Helpers

        private List<object> Values(string property)
        {
            if (m_Current >= m_Results.Count)
            {
                return null;
            }
            Entry entry = m_Results[m_Current];
            if (property.Equals("distinguishedName", StringComparison.OrdinalIgnoreCase))
            {
                return new List<object> { entry.Dn };
            }
            List<object> values;
            return entry.Attributes.TryGetValue(property, out values) && values.Count > 0 ? values : null;
        }

        private static string AsString(object value)
        {
            byte[] bytes = value as byte[];
            return bytes != null ? Encoding.UTF8.GetString(bytes) : (string)value;
        }

        /// <summary>Distinguished name in lower case without blanks around the separators.</summary>
        private static string NormalizeDn(string dn)
        {
            StringBuilder normal = new StringBuilder();
            foreach (string part in SplitDn(dn))
            {
                string[] pair = part.Split(new[] { '=' }, 2);
                normal.Append(normal.Length > 0 ? "," : string.Empty).Append(pair[0].Trim()).Append('=').Append(pair.Length > 1 ? pair[1].Trim() : string.Empty);
            }
            return normal.ToString().ToLowerInvariant();
        }

        private static string ParentDn(string dn)
        {
            List<string> parts = SplitDn(dn);
            return parts.Count < 2 ? string.Empty : string.Join(",", parts.GetRange(1, parts.Count - 1));
        }

        /// <summary>Splits at the commas that are not escaped with a backslash.</summary>
        private static List<string> SplitDn(string dn)
        {
            List<string> parts = new List<string>();
            int start = 0;
            for (int i = 0; i < dn.Length; i++)
            {
                if (dn[i] == '\\')
                {
                    i++;
                }
                else if (dn[i] == ',')
                {
                    parts.Add(dn.Substring(start, i - start));
                    start = i + 1;
                }
            }
            if (dn.Length > 0)
            {
                parts.Add(dn.Substring(start));
            }
            return parts;
        }

        /// <summary>Evaluates the filter term that starts at position (an opening parenthesis) and moves past it.</summary>
        private static bool Matches(Entry entry, string filter, ref int position)
        {
            position++;
            char op = filter[position];
            if (op == '&' || op == '|' || op == '!')
            {
                position++;
                bool result = op == '&';
                bool first = true;
                while (filter[position] == '(')
                {
                    bool term = Matches(entry, filter, ref position);
                    result = op == '&' ? result && term : op == '|' ? result || term : !term;
                    first = false;
                }
                position++;
                return !first && result;
            }
            int end = filter.IndexOf(')', position);
            // Only the = operator is read here: in a >=, <= or ~= term the character before '='
            // stays part of the attribute name, so the term looks for an attribute of that odd
            // name.
            string[] comparison = filter.Substring(position, end - position).Split(new[] { '=' }, 2);
            position = end + 1;
            string name = comparison[0].Trim();
            // Escapes such as \2a, which LDAP filter values use for special characters, are not
            // decoded in this stub, so they are compared as typed.
            string pattern = comparison[1].Trim();
            List<object> values;
            if (name.Equals("distinguishedName", StringComparison.OrdinalIgnoreCase))
            {
                values = new List<object> { entry.Dn };
            }
            else if (!entry.Attributes.TryGetValue(name, out values))
            {
                return false;
            }
            foreach (object value in values)
            {
                // Each value is compared as text ignoring case, with binary values decoded as
                // UTF-8, whereas an LDAP server compares each attribute by its own matching rule.
                if (pattern == "*" || WildcardMatch(AsString(value), pattern))
                {
                    return true;
                }
            }
            return false;
        }

        private static bool WildcardMatch(string value, string pattern)
        {
            string[] pieces = pattern.Split('*');
            if (pieces.Length == 1)
            {
                return string.Equals(value, pattern, StringComparison.OrdinalIgnoreCase);
            }
            int index = 0;
            for (int i = 0; i < pieces.Length; i++)
            {
                int found = value.IndexOf(pieces[i], index, StringComparison.OrdinalIgnoreCase);
                if (found < 0 || (i == 0 && found != 0))
                {
                    return false;
                }
                index = found + pieces[i].Length;
            }
            return pieces[pieces.Length - 1].Length == 0 || value.EndsWith(pieces[pieces.Length - 1], StringComparison.OrdinalIgnoreCase);
        }

        #endregion
    }
}
