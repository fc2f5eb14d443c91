// Stand-in for the object model of System.Management.Automation (PSObject, properties, credentials, error records),
// shaped like the objects a remote PowerShell session hands back.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Security;

namespace System.Management.Automation
{
    public abstract class PSMemberInfo
    {
        public string Name { get; protected set; }
        public abstract object Value { get; set; }
    }

    public abstract class PSPropertyInfo : PSMemberInfo
    {
        public abstract string TypeNameOfValue { get; }
    }

    public class PSNoteProperty : PSPropertyInfo
    {
        public PSNoteProperty(string name, object value) { Name = name; Value = value; }
        public override object Value { get; set; }
        public override string TypeNameOfValue => Value == null ? "System.Object" : Value.GetType().FullName;
    }

    public class PSMemberInfoCollection<T> : IEnumerable<T> where T : PSMemberInfo
    {
        private readonly List<T> m_members = new List<T>();

        /// <summary>The member of that name (case-insensitive), or null.</summary>
        public T this[string name] => m_members.FirstOrDefault(m => string.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase));

        public void Add(T member)
        {
            // Adding a member whose name is already present (case-insensitive) replaces the old
            // one here; PowerShell's collection throws an ExtendedTypeSystemException for a
            // duplicate name instead.
            m_members.RemoveAll(m => string.Equals(m.Name, member.Name, StringComparison.OrdinalIgnoreCase));
            m_members.Add(member);
        }

        public IEnumerator<T> GetEnumerator() => m_members.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class PSObject
    {
        private readonly PSMemberInfoCollection<PSPropertyInfo> m_properties = new PSMemberInfoCollection<PSPropertyInfo>();

        /// <summary>A property bag, like a deserialized object of a remote session.</summary>
        public PSObject() { BaseObject = this; }
        public PSObject(object obj) { BaseObject = obj ?? this; }

        public object BaseObject { get; }
        /// <summary>The .NET type the object stands for, as "-is [type]" tests it.</summary>
        internal string TypeName;
        public PSMemberInfoCollection<PSPropertyInfo> Properties => m_properties;

        /// <summary>Sets a note property, replacing one of the same name.</summary>
        internal PSObject Set(string name, object value)
        {
            var existing = m_properties[name];
            if (existing != null) existing.Value = value;
            else m_properties.Add(new PSNoteProperty(name, value));
            return this;
        }

        internal object Get(string name) => m_properties[name]?.Value;

        public override string ToString()
        {
            if (!ReferenceEquals(BaseObject, this)) return Convert.ToString(BaseObject);
            return Convert.ToString(Get("Name") ?? Get("ID") ?? string.Empty);
        }
    }

    public sealed class PSCredential
    {
        public PSCredential(string userName, SecureString password) { UserName = userName; Password = password; }
        public string UserName { get; }
        public SecureString Password { get; }

        internal string PlainPassword()
        {
            IntPtr ptr = Runtime.InteropServices.Marshal.SecureStringToGlobalAllocUnicode(Password);
            try { return Runtime.InteropServices.Marshal.PtrToStringUni(ptr); }
            finally { Runtime.InteropServices.Marshal.ZeroFreeGlobalAllocUnicode(ptr); }
        }
    }

    /// <summary>
    /// This is a plain Collection; the PowerShell class is also thread-safe and raises DataAdded
    /// events.
    /// </summary>
    public class PSDataCollection<T> : Collection<T> { }

    public class ErrorCategoryInfo
    {
        internal ErrorCategoryInfo(string activity) { Activity = activity; }
        public string Activity { get; }
    }

    public class ErrorRecord
    {
        public ErrorRecord(Exception exception, string errorId, string activity)
        {
            Exception = exception;
            FullyQualifiedErrorId = errorId;
            CategoryInfo = new ErrorCategoryInfo(activity);
        }
        public Exception Exception { get; }
        public string FullyQualifiedErrorId { get; }
        public ErrorCategoryInfo CategoryInfo { get; }
    }

    public class RuntimeException : Exception
    {
        public RuntimeException(string message) : base(message) { }
        public RuntimeException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>A terminating error raised in the remote session.</summary>
    public class RemoteException : RuntimeException
    {
        public RemoteException(ErrorRecord errorRecord) : base(errorRecord.Exception.Message) { ErrorRecord = errorRecord; }
        public ErrorRecord ErrorRecord { get; }
    }
}

namespace System.Management.Automation.Language
{
    /// <summary>
    /// EscapeSingleQuotedStringContent here doubles only the ASCII apostrophe; PowerShell's version
    /// also doubles the typographic single quotes, which its parser treats as quotes too.
    /// </summary>
    public static class CodeGeneration
    {
        /// <summary>Doubles the single quotes, so the text stays one '...' literal.</summary>
        public static string EscapeSingleQuotedStringContent(string value) => (value ?? string.Empty).Replace("'", "''");
    }
}

namespace System.Management.Automation.Remoting
{
    public class PSRemotingTransportException : RuntimeException
    {
        public PSRemotingTransportException(string message) : base(message) { }
    }
}
