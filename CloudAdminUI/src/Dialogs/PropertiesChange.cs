/*
 * Holds two IPropertiesItemData references, old and new, each null until a caller assigns it.
 */
namespace CloudAdminUI.Dialogs
{
    public class PropertiesChange
    {
        public CloudAdminAPI.Interfaces.IPropertiesItemData oldProperties = null;
        public CloudAdminAPI.Interfaces.IPropertiesItemData newProperties = null;
    }

}
