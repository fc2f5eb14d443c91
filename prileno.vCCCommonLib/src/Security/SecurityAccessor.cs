using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;

namespace prileno.vCCCommonLib.Security
{
    /// <summary>
    /// Permission checks for the logged-on user: the groups he belongs to (set at login) against
    /// the group assignments of an item, inherited from its parents while it has none of its own.
    /// Group -1 is the built-in administrators group; idents of item -1 are the global ones.
    /// </summary>
    public static class SecurityAccessor
    {
        private static List<int> m_AssignedGroups = new List<int>();
        private static Dictionary<SecurityDataItem, SecurityDataItem> m_ParentChildTable = new Dictionary<SecurityDataItem, SecurityDataItem>();

        public static string AdminGroupName
        {
            get { return GetResources.Res("Security.AdminGroup.Name"); }
        }

        public static string AdminGroupDescription
        {
            get { return GetResources.Res("Security.AdminGroup.Description"); }
        }

        /// <summary>
        /// Ids of the groups the logged-on user belongs to.
        /// </summary>
        public static List<int> AssignedGroups
        {
            get { return m_AssignedGroups; }
            set { m_AssignedGroups = value ?? new List<int>(); }
        }

        /// <summary>
        /// Parent of each item that is not kept in the data items table (child key, parent value).
        /// </summary>
        public static Dictionary<SecurityDataItem, SecurityDataItem> ParentChildTable
        {
            get { return m_ParentChildTable; }
            set { m_ParentChildTable = value; }
        }

        /// <summary>
        /// Permissions are not in force in file mode, nor for the remote desktop product unless
        /// its authentication is switched on.
        /// </summary>
        private static bool SecurityDisabled
        {
            get
            {
                return GetXmlConfiguration.FileMode ||
                    (GetXmlConfiguration.RemoteDesktop && !GetPreferences.GetValueAsBoolean(PreferencesTypes.vRD_ActivateAuthentication, false));
            }
        }

        public static bool IsAdministrator
        {
            get { return SecurityDisabled || m_AssignedGroups.Contains(-1); }
        }

        public static bool HasAnyRole()
        {
            return m_AssignedGroups.Count > 0;
        }

        /// <summary>
        /// Global permission (not bound to an item).
        /// </summary>
        public static bool IsAllowedForSecurityIdent(string securityIdent)
        {
            return IsAllowedForSecurityIdent(-1, 0, securityIdent);
        }

        public static bool IsAllowedForSecurityIdent(int itemId, ObjectTypes objectType, string securityIdent)
        {
            return IsAllowedForSecurityIdent(itemId, objectType, string.Empty, securityIdent);
        }

        /// <summary>
        /// Permission for a child type below the item: the ident split by child type
        /// ("_CreateSubItems_:1234") or, for a type whose permissions are not split, the ident itself.
        /// </summary>
        public static bool IsAllowedForSecurityIdent(int itemId, ObjectTypes objectType, ObjectTypes childObjectType, string securityIdent)
        {
            return IsAllowedForSecurityIdent(itemId, objectType, securityIdent + ":" + (int)childObjectType)
                || IsAllowedForSecurityIdent(itemId, objectType, securityIdent);
        }

        public static bool IsAllowedForSecurityIdent(int itemId, ObjectTypes objectType, string externalId, string securityIdent)
        {
            if (IsAdministrator)
            {
                return true;
            }
            foreach (SecurityGroupAssignments assignment in GetSecurityGroupAssignmentsForItem(itemId, objectType, externalId))
            {
                if (m_AssignedGroups.Contains(assignment.GroupId) && assignment.SecurityIdents != null &&
                    assignment.SecurityIdents.Contains(securityIdent))
                {
                    return true;
                }
            }
            return false;
        }

        public static List<SecurityGroupAssignments> GetSecurityGroupAssignmentsForItem(int itemId, ObjectTypes objectType)
        {
            return GetSecurityGroupAssignmentsForItem(itemId, objectType, string.Empty);
        }

        /// <summary>
        /// The item's own assignments, or its parent's when it has none.
        /// </summary>
        public static List<SecurityGroupAssignments> GetSecurityGroupAssignmentsForItem(int itemId, ObjectTypes objectType, string externalId)
        {
            // file mode keeps no permissions
            if (GetXmlConfiguration.FileMode)
            {
                return new List<SecurityGroupAssignments>();
            }
            List<SecurityGroupAssignments> list = SecurityDb.GetSecurityAssignmentsForItem(itemId, objectType, externalId);
            if ((list == null || list.Count == 0) && itemId > 0)
            {
                return GetSecurityGroupAssignmentsForItemsParent(itemId, objectType, externalId);
            }
            return list ?? new List<SecurityGroupAssignments>();
        }

        public static List<SecurityGroupAssignments> GetSecurityGroupAssignmentsForItemsParent(int itemId, ObjectTypes objectType, string externalId)
        {
            // the file mode store keeps no data items to find the parent in
            if (GetXmlConfiguration.FileMode)
            {
                return new List<SecurityGroupAssignments>();
            }
            SecurityDataItem parent;
            if (!m_ParentChildTable.TryGetValue(new SecurityDataItem(itemId, objectType, externalId ?? string.Empty), out parent))
            {
                ITreeNodeItem item = DataItemsDb.GetDataItemById(itemId);
                if (item == null || item.ParentId <= 0)
                {
                    return GetSecurityGroupAssignmentsForItem(-1, 0, string.Empty);
                }
                ITreeNodeItem parentItem = DataItemsDb.GetDataItemById(item.ParentId);
                parent = new SecurityDataItem(item.ParentId, parentItem == null ? 0 : parentItem.ObjectType);
            }
            if (parent.Id <= 0)
            {
                return GetSecurityGroupAssignmentsForItem(-1, 0, string.Empty);
            }
            return GetSecurityGroupAssignmentsForItem(parent.Id, parent.ObjectType, parent.ExternalId);
        }

        public static void DeleteSecurityGroupAssignmentsForItem(int itemId, ObjectTypes objectType)
        {
            foreach (SecurityGroupAssignments assignment in SecurityDb.GetSecurityAssignmentsForItem(itemId, objectType).ToArray())
            {
                SecurityDb.DeleteSecurityGroupForItem(itemId, objectType, assignment.GroupId);
            }
        }
    }
}
