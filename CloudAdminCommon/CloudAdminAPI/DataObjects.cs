using System;
using CloudAdminAPI.Interfaces;

namespace CloudAdminAPI.DataObjects
{
    /// <summary>
    /// Item of the item tree.
    /// </summary>
    public class BaseItem : IBaseItem
    {
        public Guid ItemId { get; set; }
        public Guid ParentItemId { get; set; }
        public Guid UserId { get; set; }
        public Guid NodeTypeId { get; set; }
        public Guid ImageId { get; set; }
        public string Text { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public bool Private { get; set; }
        public string ExternalId { get; set; } = string.Empty;
    }

    /// <summary>
    /// Properties of one role of an item, as XML; UserId Guid.Empty holds the shared properties.
    /// </summary>
    public class PropertiesItemData
    {
        public Guid ItemId;
        public Guid PropertiesId;
        public Guid UserId;
        public string XmlData = string.Empty;
    }

    /// <summary>
    /// Which properties a read asks for.
    /// </summary>
    public enum PropertiesUsageTypes
    {
        Undefined,
        Default
    }

    /// <summary>
    /// Protocols of a connection.
    /// </summary>
    public enum ConnectionProtocols
    {
        None = -1,
        RDP,
        ICA,
        VNC,
        SSH,
        Telnet,
        HTTP,
        ExtApp
    }
}
