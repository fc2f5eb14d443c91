using System.Collections.Generic;
using CloudAdminCommon.Interfaces;

namespace CloudAdminAPI.Interfaces
{
    /// <summary>
    /// A property page of a node role: the properties dialog sets the properties, reads them back to save them.
    /// </summary>
    public interface IPropertiesControl
    {
        object Properties { get; set; }
        bool ReadOnly { set; }
    }

    /// <summary>
    /// A property page that edits several items at once: takes over only the fields whose multi-edit tags are listed.
    /// </summary>
    public interface IPropertiesControlMultiEditCustomizeProperties
    {
        object CustomizePropertiesWithMultiEditTags(object oldProperties, object customizedProperties, List<string> multiEditTags);
    }

    /// <summary>
    /// A property page that needs the item it edits.
    /// </summary>
    public interface INodeRolePropertiesBaseItemAccess
    {
        IBaseItem BaseItem { get; set; }
    }

    /// <summary>
    /// A property page told whether its item is still being created.
    /// </summary>
    public interface IPropertiesItemCreate
    {
        bool CreateItem { set; }
    }

    /// <summary>
    /// A property page that can have the properties dialog save the item.
    /// </summary>
    public interface IPropertiesItemAccessSave
    {
        ICustomPropertiesDialogSave SaveOperator { set; }
    }

    /// <summary>
    /// Properties of one role of an item, as the properties dialog keeps them before and after a change.
    /// </summary>
    public interface IPropertiesItemData
    {
    }
}
