/*
 * Reads and writes security groups, group members and per-item group assignments through stored
 * procedures on an IDbProvider, and keeps SecurityCacheProvider.DataProvider in step. Each method
 * gets a provider from Configuration.GetDbProvider, sets the command and its parameters, executes
 * it and closes the connection in a finally block. Groups and assignments are loaded once into the
 * cache behind the ReadAllGroups and ReadAllGroupsAssignments flags, and later reads are served
 * from it. Group edits update the cache before the offline check, and member edits write to the
 * database first and to the cache afterwards.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Data;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.ExceptionHandler;

namespace prileno.vCCCommonLib.Security
{
	public class SecurityDb
	{
		/// <summary>
		/// The group is cached first. In offline mode the method returns -1 and leaves the cached
		/// group's GroupId unchanged.
		/// </summary>
		public static int AddSecurityGroup(SecurityGroup group)
		{
			SecurityCacheProvider.DataProvider.SetGroupInCache(group);
			if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
				return -1;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{				
				oDbProvider.SetCommand("vConsoleSecurityAddGroup");
				// @GroupId goes in as 0 and is read back as an output. It only replaces
				// group.GroupId when the procedure reports affected rows; otherwise the existing
				// GroupId is returned.
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, 0, ParameterDirection.InputOutput);
				oDbProvider.AddParameter("@Groupname", DbType.String, 100, group.Groupname);
				oDbProvider.AddParameter("@Description", DbType.String, 255, group.Description);

				if (oDbProvider.ExecuteNonQuery() > 0)
				{
					group.GroupId = System.Convert.ToInt32(oDbProvider.GetOutputParameter("@GroupId").ToString());
				}
				return group.GroupId;
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}

		/// <summary>
		/// The cache entry is removed before the offline check, so an offline delete changes only
		/// the cache.
		/// </summary>
		public static void DeleteSecurityGroup(int groupId)
		{
			SecurityCacheProvider.DataProvider.RemoveGroupInCache(groupId);
			if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
				return;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{				
				oDbProvider.SetCommand("vConsoleSecurityDeleteGroup");
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, groupId);

				oDbProvider.ExecuteNonQuery();
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}
		
		/// <summary>
		/// In offline mode neither the database nor the cache is touched. The cached member list
		/// changes only after ExecuteNonQuery returns, so a failed delete leaves the user in the
		/// cache.
		/// </summary>
		public static void DeleteSecurityGroupUser(SecurityGroupUser user)
		{
			if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
				return;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{
				oDbProvider.SetCommand("vConsoleSecurityDeleteGroupUser");
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, user.GroupId);
				oDbProvider.AddParameter("@UserId", DbType.Int32, 4, user.Id);

				oDbProvider.ExecuteNonQuery();
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			// When the group is not in the cache, there is no member list to update.
			SecurityGroup group = SecurityCacheProvider.DataProvider.GetGroupFromCache(user.GroupId);
			if (group != null)
				group.GroupUsers.Remove(user);
		}

		public static void AddSecurityGroupUser(SecurityGroupUser user)
		{
			if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
				return;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{				
				oDbProvider.SetCommand("vConsoleSecurityAddGroupUser");
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, user.GroupId);
				// @UserId is InputOutput: user.Id goes in, and the stored value is written back
				// into user.Id before the user is added to the cache.
				oDbProvider.AddParameter("@UserId", DbType.Int32, 4, user.Id, ParameterDirection.InputOutput);
				oDbProvider.AddParameter("@SID", DbType.String, 100, user.SID);
				oDbProvider.AddParameter("@Domain", DbType.String, 50, user.Domain);
				oDbProvider.AddParameter("@Username", DbType.String, 100, user.Username);
				oDbProvider.AddParameter("@Type", DbType.Int32, 4, user.UserType);

				oDbProvider.ExecuteNonQuery();
				user.Id = System.Convert.ToInt32(oDbProvider.GetOutputParameter("@UserId"));
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			SecurityGroup group = SecurityCacheProvider.DataProvider.GetGroupFromCache(user.GroupId);
			if (group != null)
			{
				// A cached group may have a null member list, so one is created before the new
				// user is appended.
				if (group.GroupUsers == null)
					group.GroupUsers = new List<SecurityGroupUser>();
				group.GroupUsers.Add(user);
			}
		}

		/// <summary>
		/// As in AddSecurityGroup, the cache is updated first and offline mode skips only the
		/// database write.
		/// </summary>
		public static void UpdateSecurityGroup(SecurityGroup group)
		{
			SecurityCacheProvider.DataProvider.SetGroupInCache(group);
			if (vCCCommonLib.Configuration.GetXmlConfiguration.OfflineMode)
				return;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{
				oDbProvider.SetCommand("vConsoleSecurityUpdateGroup");
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, group.GroupId);
				oDbProvider.AddParameter("@Groupname", DbType.String, 50, group.Groupname);
				oDbProvider.AddParameter("@Description", DbType.String, 255, group.Description);
				
				oDbProvider.ExecuteNonQuery();
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}

		/// <summary>
		/// The database is read only while ReadAllGroups is false; otherwise the cached list is
		/// returned. The list always begins with the built-in admin group, id -1, which has an
		/// empty member list.
		/// </summary>
		public static List<SecurityGroup> GetAllSecurityGroups()
		{
			if (!SecurityCacheProvider.DataProvider.ReadAllGroups)
			{
				List<SecurityGroup> lstSecurityGroups = new List<SecurityGroup>();

				CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
				SecurityGroup actSecurityGroup = null;
				try
				{
					// The counter starts at -1, the admin group's id, so the first row with any
					// other GroupId opens a new group.
					int actGroupId = -1;

					// create admins Group (exists only in cache...)
					actSecurityGroup = new SecurityGroup();
					actSecurityGroup.GroupId = -1;
					actSecurityGroup.Groupname = SecurityAccessor.AdminGroupName;
					actSecurityGroup.Description = SecurityAccessor.AdminGroupDescription;
					actSecurityGroup.BuiltInGroup = true;
					
					// first add built-in Group (which has id -1)
					lstSecurityGroups.Add(actSecurityGroup);
					actSecurityGroup.GroupUsers = new List<SecurityGroupUser>();
					
					oDbProvider.SetCommand("vConsoleSelectAllSecurityGroups");
					oDbProvider.ExecuteReader();
					
					// Rows must arrive grouped by GroupId, because a new SecurityGroup starts
					// whenever the id changes. Example: rows (5, ann), (5, bob), (7, no user) give
					// group 5 with two members and group 7 with none.
					while (oDbProvider.ReadNextRow())
					{
						int groupId = oDbProvider.GetInt32FromReader("GroupId");
						if (groupId != actGroupId)
						{
							actGroupId = groupId;
							actSecurityGroup = new SecurityGroup();
							actSecurityGroup.GroupId = groupId;
							actSecurityGroup.Groupname = oDbProvider.GetStringFromReader("Groupname");
							actSecurityGroup.Description = oDbProvider.GetStringFromReader("Description");
							lstSecurityGroups.Add(actSecurityGroup);
							actSecurityGroup.GroupUsers = new List<SecurityGroupUser>();
						}
						string username = oDbProvider.GetStringFromReader("Username");
						// A row without a Username still creates its group but adds no member.
						if (!string.IsNullOrEmpty(username))
						{
							SecurityGroupUser actUser = new SecurityGroupUser();
							actUser.GroupId = actGroupId;
							actUser.Id = oDbProvider.GetInt32FromReader("UserId");
							actUser.Domain = oDbProvider.GetStringFromReader("Domain");
							actUser.SID = oDbProvider.GetStringFromReader("SID");
							actUser.Username = oDbProvider.GetStringFromReader("Username");
							actSecurityGroup.GroupUsers.Add(actUser);
						}
					}					
				}
				finally
				{
					oDbProvider.CloseConnection();
				}
                // The flag and the list are set only after the read completes, so an exception
                // leaves ReadAllGroups false and the next call queries again.
                SecurityCacheProvider.DataProvider.ReadAllGroups = true;
                SecurityCacheProvider.DataProvider.CachedGroups = lstSecurityGroups;
			}

            return SecurityCacheProvider.DataProvider.CachedGroups;
		}
		
		public static List<SecurityGroupAssignments> GetSecurityAssignmentsForItem(int itemId, vCCAPI.ObjectTypes objectType)
		{
			return GetSecurityAssignmentsForItem(itemId, objectType, string.Empty);
		}

		/// <summary>
		/// Bulk-loads all assignments first if needed, then looks up the (item, type, externalId)
		/// key. On a miss it queries that item alone and caches the result, even an empty list.
		/// </summary>
		public static List<SecurityGroupAssignments> GetSecurityAssignmentsForItem(int itemId, vCCAPI.ObjectTypes objectType, string externalId)
		{
			if (!SecurityCacheProvider.DataProvider.ReadAllGroupsAssignments)
				GetSecurityAssignmentsForAllItems();

			// The provider is taken before the cache lookup, and the finally block closes it even
			// when the cache answers.
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			try
			{
				
				List<SecurityGroupAssignments> lstGroupAssignments = SecurityCacheProvider.DataProvider.GetGroupAssignmentListFromCache(itemId, objectType, externalId);
				if (lstGroupAssignments != null)
				{
					return lstGroupAssignments;
				}

				lstGroupAssignments = new List<SecurityGroupAssignments>();
				int actGroupId = -1;
				SecurityGroupAssignments actSecurityAssignment = null;
				oDbProvider.SetCommand("vConsoleSelectSecurityGroupAssignmentsForItem");
				oDbProvider.AddParameter("@DataId", DbType.Int32, 4, itemId);
				oDbProvider.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
				oDbProvider.AddParameter("@ExternalId", DbType.String, 100, externalId);

				oDbProvider.ExecuteReader();
				while (oDbProvider.ReadNextRow())
				{
					// Consecutive rows with the same GroupId fill one assignment's SecurityIdents,
					// so the rows must be grouped by GroupId.
					int groupId = oDbProvider.GetInt32FromReader("GroupId");
					if (groupId != actGroupId)
					{
						actGroupId = groupId;
						actSecurityAssignment = new SecurityGroupAssignments();
						actSecurityAssignment.GroupId = groupId;
						actSecurityAssignment.DataId = itemId;
						// The admin group takes its name from SecurityAccessor and not from the
						// row.
						if (actSecurityAssignment.GroupId == -1)
						{
							actSecurityAssignment.GroupName = SecurityAccessor.AdminGroupName;
						}
						else 
							actSecurityAssignment.GroupName = oDbProvider.GetStringFromReader("Groupname");
						lstGroupAssignments.Add(actSecurityAssignment);
						actSecurityAssignment.SecurityIdents = new List<string>();
					}
					string securityIdent = oDbProvider.GetStringFromReader("SecurityIdent");
					if (!string.IsNullOrEmpty(securityIdent))
					{
						actSecurityAssignment.SecurityIdents.Add(securityIdent);
					}
				}

				SecurityCacheProvider.DataProvider.SetGroupAssignmentInCache(itemId, objectType, externalId, lstGroupAssignments);
				return lstGroupAssignments;
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}

		public static void DeleteSecurityGroupForItem(int dataId, vCCAPI.ObjectTypes objectType, int groupId)
		{
			DeleteSecurityGroupForItem(dataId, objectType, string.Empty, groupId);
		}
		
		/// <summary>
		/// The database row is deleted first, and the cache entry is removed only when that
		/// succeeds.
		/// </summary>
		public static void DeleteSecurityGroupForItem(int dataId, vCCAPI.ObjectTypes objectType, string externalId, int groupId)
		{
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			try
			{
				oDbProvider.SetCommand("vConsoleSecurityDeleteGroupAssignmentsForItem");
				oDbProvider.AddParameter("@DataId", DbType.Int32, 4, dataId);
				oDbProvider.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
				oDbProvider.AddParameter("@ExternalId", DbType.String, 100, externalId);
				oDbProvider.AddParameter("@GroupId", DbType.String, 4, groupId);
				oDbProvider.ExecuteNonQuery();
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			SecurityCacheProvider.DataProvider.RemoveSecurityGroupAssignmentsForItem(dataId, objectType, externalId, groupId);
		}

		public static void GetSecurityAssignmentsForAllItems()
		{
			if (SecurityCacheProvider.DataProvider.ReadAllGroupsAssignments)
				return;
			// The flag is set before the query, so any later call returns at once, even after a
			// failed read.
			SecurityCacheProvider.DataProvider.ReadAllGroupsAssignments = true;
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();

			try
			{
				List<SecurityGroupAssignments> lstGroupAssignments = null;
				// -1111 serves as "no row yet". It cannot be -1, because -1 is the admin GroupId
				// and the DataId used by UpdateGlobalSecurityIdentsOfGroup. This way the first row
				// always opens a new list.
				int actDataId = -1111;
				int actGroupId = -1111;
				vCCAPI.ObjectTypes actObjectType = 0;
				string actExternalId = string.Empty;
				SecurityGroupAssignments actSecurityAssignment = null;
				
				oDbProvider.SetCommand("vConsoleSelectSecurityGroupAssignmentsForAllItems");

				oDbProvider.ExecuteReader();
				while (oDbProvider.ReadNextRow())
				{
					int dataId = oDbProvider.GetInt32FromReader("DataId");
					int groupId = oDbProvider.GetInt32FromReader("GroupId");
					vCCAPI.ObjectTypes objectType = (vCCAPI.ObjectTypes)oDbProvider.GetInt32FromReader("ObjectType");
					string externalId = oDbProvider.GetStringFromReader("ExternalId");

					// Rows must be sorted by item key and then by GroupId. A key change starts a
					// new list and registers it in the cache. A GroupId change within the same key
					// appends a new assignment to the list and registers that assignment. Example:
					// (10,A,G1), (10,A,G2), (11,A,G1) give item 10 the groups G1 and G2, and item
					// 11 the group G1.
					if (dataId != actDataId || objectType != actObjectType || externalId != actExternalId) //Neue Liste
					{
						actGroupId = groupId;
						actDataId = dataId;
						actObjectType = objectType;
						actExternalId = externalId;										

						lstGroupAssignments = new List<SecurityGroupAssignments>();
						actSecurityAssignment = new SecurityGroupAssignments();
						actSecurityAssignment.GroupId = groupId;
						actSecurityAssignment.DataId = dataId;
						actSecurityAssignment.ObjectType = objectType;
						actSecurityAssignment.ExternalId = externalId;										
						if (actSecurityAssignment.GroupId == -1)
						{
							actSecurityAssignment.GroupName = SecurityAccessor.AdminGroupName;
						}
						else
							actSecurityAssignment.GroupName = oDbProvider.GetStringFromReader("Groupname");
						lstGroupAssignments.Add(actSecurityAssignment);
						actSecurityAssignment.SecurityIdents = new List<string>();
						SecurityCacheProvider.DataProvider.AddGroupAssignmentInCache(actDataId, objectType, externalId, lstGroupAssignments);
					}
					else																//Neue Group
                        if (groupId != actGroupId)
					{
						actGroupId = groupId;
						actSecurityAssignment = new SecurityGroupAssignments();
						actSecurityAssignment.GroupId = groupId;
						actSecurityAssignment.DataId = dataId;
						actSecurityAssignment.ObjectType = objectType;
						actSecurityAssignment.ExternalId = externalId;
						if (actSecurityAssignment.GroupId == -1)
						{
							actSecurityAssignment.GroupName = SecurityAccessor.AdminGroupName;
						}
						else
							actSecurityAssignment.GroupName = oDbProvider.GetStringFromReader("Groupname");
						lstGroupAssignments.Add(actSecurityAssignment);
						actSecurityAssignment.SecurityIdents = new List<string>();
						SecurityCacheProvider.DataProvider.AddGroupAssignmentInCache(actDataId, objectType, externalId, actSecurityAssignment);
					}
					string securityIdent = oDbProvider.GetStringFromReader("SecurityIdent");
					if (!string.IsNullOrEmpty(securityIdent))
					{
						actSecurityAssignment.SecurityIdents.Add(securityIdent);
					}
				}

				// The last item's list is stored again with SetGroupAssignmentInCache. This is
				// skipped when the query returned no rows.
				if (actDataId != -1111)
				{
					SecurityCacheProvider.DataProvider.SetGroupAssignmentInCache(actDataId, actObjectType, actExternalId, lstGroupAssignments);
				}
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}

		/// <summary>
		/// Queries the database directly with no cache, filtering only by group and item id.
		/// </summary>
		public static List<string> GetSecurityAssignmentsForGroup(int groupId, int itemId)
		{
			List<string> groupAssignments = new List<string>();
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			try
			{
				oDbProvider.SetCommand("vConsoleSelectSecurityIdentsForGroup"); 
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, groupId);
				oDbProvider.AddParameter("@DataId", DbType.Int32, 4, itemId);
				
				oDbProvider.ExecuteReader();
				while (oDbProvider.ReadNextRow())
				{
					string securityIdent = oDbProvider.GetStringFromReader("SecurityIdent");
					if (!string.IsNullOrEmpty(securityIdent))
					{
						groupAssignments.Add(securityIdent);
					}
				}
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			return groupAssignments;
		}
		
		public static void UpdateSecurityAssignmentsOfItem(int itemId, vCCAPI.ObjectTypes objectType, List<SecurityGroupAssignments> assignments)
		{
			UpdateSecurityAssignmentsOfItem(itemId, objectType, string.Empty, assignments);
		}

		/// <summary>
		/// Each group's idents are written with DataId set to itemId, and then the cached list for
		/// the key is replaced by the given assignments.
		/// </summary>
		public static void UpdateSecurityAssignmentsOfItem(int itemId, vCCAPI.ObjectTypes objectType, string externalId, List<SecurityGroupAssignments> assignments)
		{
			foreach (SecurityGroupAssignments groupAssignment in assignments)
			{
				groupAssignment.DataId = itemId;
				UpdateSecurityIdentsOfGroup(itemId, objectType, externalId, groupAssignment);
				
			}
			SecurityCacheProvider.DataProvider.SetGroupAssignmentInCache(itemId, objectType, externalId, assignments);
		}

        /// <summary>
        /// Item id -1 and object type 0 address the group's global idents, which belong to no item.
        /// </summary>
        public static void UpdateGlobalSecurityIdentsOfGroup(SecurityGroupAssignments assignments) {
            UpdateSecurityIdentsOfGroup(-1, 0, string.Empty, assignments);
        }

		public static void UpdateSecurityIdentsOfGroup(int itemId, vCCAPI.ObjectTypes objectType, SecurityGroupAssignments assignments)
		{
			UpdateSecurityIdentsOfGroup(itemId, objectType, string.Empty, assignments);
		}

		public static void UpdateSecurityIdentsOfGroup(int itemId, vCCAPI.ObjectTypes objectType, string externalId, SecurityGroupAssignments assignments)
		{
			// A null ident list writes nothing. The admin group, id -1, is written only when its
			// first ident is "_NoInherit_".
			if (assignments.SecurityIdents == null)
				return;
			if (assignments.GroupId == -1 &&
				(assignments.SecurityIdents == null || assignments.SecurityIdents.Count == 0 || assignments.SecurityIdents[0] != "_NoInherit_"))
			{
				return;
			}

			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			try
			{
				oDbProvider.SetCommand("vConsoleSecurityUpdateIdentsForGroup");
				oDbProvider.AddParameter("@DataId", DbType.Int32, 4, itemId);
				oDbProvider.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
				oDbProvider.AddParameter("@ExternalId", DbType.String, 100, externalId);
				oDbProvider.AddParameter("@GroupId", DbType.Int32, 4, assignments.GroupId);
				// Idents are joined with a trailing comma: ["Read", "Write"] becomes
				// "Read,Write,". An empty list sends an empty string.
				string idents = string.Empty;
				foreach (string ident in assignments.SecurityIdents)
				{
					idents += ident + ",";
				}
				oDbProvider.AddParameter("@Idents", DbType.String, 4000, idents);
				oDbProvider.ExecuteNonQuery();
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
		}

		/// <summary>
		/// Sends the SIDs in batches as quoted, comma-separated strings and returns the distinct
		/// non-zero group ids. On any error it logs and returns null. With no SIDs, the loop still
		/// runs once with an empty string.
		/// </summary>
		public static List<int> GetAllAssignedGroupsForSids(System.Security.Principal.IdentityReferenceCollection sids)
		{
            CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			List<int> lstGroups = new List<int>();
            try
            {
				int curSidPos = 0;
				bool MaxStringLenReached = false;
				do
				{
					System.Text.StringBuilder sbSids = new StringBuilder();
					// Each pass assumes it is the last. It is marked unfinished only when the next
					// SID would push the batch past the limit.
					MaxStringLenReached = true;
					while (curSidPos < sids.Count)
					{
						sbSids.Append("'" + sids[curSidPos].ToString() + "'");
						curSidPos++;
						if (curSidPos < sids.Count)
						{
							// The +3 counts the two quotes and the comma for the next SID.
							// Example: a batch of 3360 characters and a 40-character SID give
							// 3403, which is over 3400, so that SID starts the next batch. This
							// keeps every batch below the 3500-character parameter. A single SID
							// over the limit is still sent alone.
							if ((sbSids.Length + sids[curSidPos].ToString().Length + 3) > 3400)
							{
								MaxStringLenReached = false;
								break;
							}
							sbSids.Append(",");
						}
					}

					oDbProvider.SetCommand("vConsoleSecuritySelectGroupsForSids");
					// The same provider and command are reused for each batch, so the previous
					// batch's @Sids parameter is cleared first.
					oDbProvider.ClearAllParameters();
					oDbProvider.AddParameter("@Sids", DbType.String, 3500, sbSids.ToString());
					DataTable dtGroups = oDbProvider.ExecuteDataSet().Tables[0];

					foreach (DataRow row in dtGroups.Rows)
					{
						int groupId = CommonLib.Helper.Helper.GetIntFromDataRow(row, "GroupId");
						// Group id 0 is skipped, and a group returned by several batches is added
						// only once.
						if (groupId != 0 && !lstGroups.Contains(groupId))
							lstGroups.Add(groupId);
					}
				} while (!MaxStringLenReached);
            }
            catch (Exception ex)
            {
                vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.vCC, "Error reading user roles", true);
                return null;
            }
            finally
            {
                oDbProvider.CloseConnection();
            }
            return lstGroups;
		}

		public static List<int> GetAllAssignedGroupsForUsername(string username)
		{
			List<int> securityGroups = new List<int>();
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			
			try
			{				
				oDbProvider.SetCommand("vConsoleSecuritySelectGroupsForUsername");
				// The 150-character size is the sum of the 100-character username and 50-character
				// domain sizes used in AddSecurityGroupUser.
				oDbProvider.AddParameter("@Username", DbType.String, 100 + 50, username);
				oDbProvider.ExecuteReader();
				while (oDbProvider.ReadNextRow())
				{
					int groupId = oDbProvider.GetInt32FromReader("GroupId");
					if (groupId != 0 && !securityGroups.Contains(groupId))
						securityGroups.Add(groupId);
				}
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			return securityGroups;
		}

		/// <summary>
		/// Returns the Username column of every row in the order the procedure returns them,
		/// without removing duplicates or empty values.
		/// </summary>
		public static List<string> GetAuthSingleUsernames()
		{
			CommonLib.Provider.Database.IDbProvider oDbProvider = Configuration.GetDbProvider.GetProvider();
			List<string> usernames = new List<string>();

			try
			{
				oDbProvider.SetCommand("vConsoleSecurityGetSingleUsernames");

				oDbProvider.ExecuteReader();
				while (oDbProvider.ReadNextRow())
				{
					usernames.Add(oDbProvider.GetStringFromReader("Username"));
				}
			}
			finally
			{
				oDbProvider.CloseConnection();
			}
			return usernames;
		}

	}
}
