using System;
using System.Collections.Generic;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;

namespace CloudAdminCommon.DataObjects
{
    /// <summary>
    /// One folder or connection read from a sync source; folders hold their children in Childs.
    /// </summary>
    public class SyncParameter
    {
        public string Name = string.Empty;
        public string ComputerName = string.Empty;
        public string Description = string.Empty;
        public string ExternalIdentifier = string.Empty;
        public Guid ImageId = Guid.Empty;
        public Guid NodeTypeId = Guid.Empty;
        public ConnectionProtocols Protocol;
        public string Url = string.Empty;
        public string MACAddress = string.Empty;
        public string IPv4 = string.Empty;
        public List<string> AdditionalIPv4 = new List<string>();
        public int Port;
        public string ConsoleIdentifier = string.Empty;
        public string HostIdentifier = string.Empty;
        public List<SyncParameter> Childs = new List<SyncParameter>();

        /// <summary>
        /// The same object of the source: same node type, external identifier and name.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as SyncParameter;
            return other != null && NodeTypeId == other.NodeTypeId && ExternalIdentifier == other.ExternalIdentifier && Name == other.Name;
        }

        public override int GetHashCode()
        {
            return (Name ?? string.Empty).GetHashCode();
        }
    }

    /// <summary>
    /// A credential item with its properties.
    /// </summary>
    public class CredentialsParameter
    {
        public CredentialsProperties CredentialsProperties;
    }

    /// <summary>
    /// A connection item to connect to.
    /// </summary>
    public class ConnectionParameter
    {
        public IBaseItem BaseItem;
    }
}
