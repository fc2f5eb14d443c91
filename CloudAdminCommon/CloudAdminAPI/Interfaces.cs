using System;

namespace CloudAdminAPI.Interfaces
{
    /// <summary>
    /// An item of the item tree (folder, connection, application, credential, favourite).
    /// </summary>
    public interface IBaseItem
    {
        Guid ItemId { get; set; }
        Guid ParentItemId { get; set; }
        Guid UserId { get; set; }
        Guid NodeTypeId { get; set; }
        Guid ImageId { get; set; }
        string Text { get; set; }
        string Description { get; set; }
        bool Private { get; set; }
        string ExternalId { get; set; }
    }

    /// <summary>
    /// A node type allowed as child of another node type.
    /// </summary>
    public interface INodeRelation
    {
        Guid NodeTypeId { get; }
    }
}
