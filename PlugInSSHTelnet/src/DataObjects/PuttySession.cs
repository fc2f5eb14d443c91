using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Microsoft.Win32;

namespace PlugInSSHTelnet.DataObjects
{
    /// <summary>
    /// A PuTTY session: the name of its registry subkey and its values. Sessions are the same when
    /// their names are, in the registry and in the data store alike.
    /// </summary>
    public class PuttySession
    {
        public string Name = string.Empty;
        public List<PuttySessionItem> Items = new List<PuttySessionItem>();

        public override bool Equals(object obj)
        {
            var other = obj as PuttySession;
            return other != null && string.Equals(Name, other.Name, StringComparison.OrdinalIgnoreCase);
        }

        public override int GetHashCode()
        {
            return (Name ?? string.Empty).ToUpperInvariant().GetHashCode();
        }
    }

    /// <summary>
    /// One registry value of a PuTTY session, with its registry type.
    /// </summary>
    [XmlInclude(typeof(string[]))]
    [XmlInclude(typeof(byte[]))]
    public class PuttySessionItem
    {
        public string Name = string.Empty;
        public RegistryValueKind Kind;
        public object Value;
    }
}
