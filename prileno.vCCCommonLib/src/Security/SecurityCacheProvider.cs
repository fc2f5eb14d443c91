/*
 * Caches security groups and per-item group assignments in one shared instance that callers can
 * swap through DataProvider. Groups sit in a flat list and are matched by GroupId. Assignment
 * lists are keyed by an item built from a data id, an object type and an external id. The lists
 * handed out are the stored ones, so any change a caller makes to them changes the cache.
 * ClearCache empties both stores and resets the two read flags.
 */
using System.Collections.Generic;
using prileno.vCCAPI;

namespace prileno.vCCCommonLib.Security
{
    /// <summary>
    /// Process-wide cache of the security groups and of the group assignments per item, kept in
    /// step by SecurityDb so permission checks need not ask the database each time.
    /// </summary>
    public class SecurityCacheProvider
    {
        /// <summary>
        /// Shared instance; the public setter lets callers put in a different provider.
        /// </summary>
        private static SecurityCacheProvider m_DataProvider = new SecurityCacheProvider();
        private Dictionary<SecurityDataItem, List<SecurityGroupAssignments>> m_Assignments = new Dictionary<SecurityDataItem, List<SecurityGroupAssignments>>();

        public static SecurityCacheProvider DataProvider
        {
            get { return m_DataProvider; }
            set { m_DataProvider = value; }
        }

        /// <summary>
        /// Only stored here; ClearCache resets both flags to false.
        /// </summary>
        public bool ReadAllGroups { get; set; }
        public bool ReadAllGroupsAssignments { get; set; }
        public List<SecurityGroup> CachedGroups { get; set; } = new List<SecurityGroup>();

        public void ClearCache()
        {
            ReadAllGroups = false;
            ReadAllGroupsAssignments = false;
            // A new list replaces the old one rather than clearing it, so a caller still holding
            // the old list keeps its contents.
            CachedGroups = new List<SecurityGroup>();
            m_Assignments.Clear();
        }

        #region groups

        public SecurityGroup GetGroupFromCache(int groupId)
        {
            // Returns null when no group has the id.
            return CachedGroups.Find(g => g.GroupId == groupId);
        }

        public void SetGroupInCache(SecurityGroup group)
        {
            // Removing first keeps at most one group per GroupId among groups added this way.
            RemoveGroupInCache(group.GroupId);
            CachedGroups.Add(group);
        }

        public void RemoveGroupInCache(int groupId)
        {
            CachedGroups.RemoveAll(g => g.GroupId == groupId);
        }

        #endregion

        #region assignments

        public List<SecurityGroupAssignments> GetGroupAssignmentListFromCache(int dataId, ObjectTypes objectType, string externalId)
        {
            List<SecurityGroupAssignments> list;
            // A null external id becomes empty, so null and "" find the same entry; the result is
            // null when the item has no entry.
            m_Assignments.TryGetValue(new SecurityDataItem(dataId, objectType, externalId ?? string.Empty), out list);
            return list;
        }

        public void SetGroupAssignmentInCache(int dataId, ObjectTypes objectType, string externalId, List<SecurityGroupAssignments> assignments)
        {
            // Stores the caller's list itself and replaces any earlier list for the item.
            m_Assignments[new SecurityDataItem(dataId, objectType, externalId ?? string.Empty)] = assignments;
        }

        public void AddGroupAssignmentInCache(int dataId, ObjectTypes objectType, string externalId, List<SecurityGroupAssignments> assignments)
        {
            // Same as SetGroupAssignmentInCache: the whole list is replaced, not merged.
            SetGroupAssignmentInCache(dataId, objectType, externalId, assignments);
        }

        /// <summary>
        /// Adds one group's assignment to the item's list, unless the list already holds it.
        /// </summary>
        public void AddGroupAssignmentInCache(int dataId, ObjectTypes objectType, string externalId, SecurityGroupAssignments assignment)
        {
            List<SecurityGroupAssignments> list = GetGroupAssignmentListFromCache(dataId, objectType, externalId);
            if (list == null)
            {
                list = new List<SecurityGroupAssignments>();
                // The new list is stored before the add, so the add below goes into the cached
                // list.
                SetGroupAssignmentInCache(dataId, objectType, externalId, list);
            }
            // Duplicates are judged by the Equals of SecurityGroupAssignments.
            if (!list.Contains(assignment))
            {
                list.Add(assignment);
            }
        }

        public void RemoveSecurityGroupAssignmentsForItem(int dataId, ObjectTypes objectType, string externalId, int groupId)
        {
            List<SecurityGroupAssignments> list = GetGroupAssignmentListFromCache(dataId, objectType, externalId);
            if (list != null)
            {
                // An item with no cached list is left untouched.
                list.RemoveAll(a => a.GroupId == groupId);
            }
        }

        #endregion
    }
}
