/*
 * Reads and writes the lock rows that mark which user holds an item, using one stored procedure
 * per operation. Most methods take a provider from GetDbProvider, set the command and parameters,
 * execute, and close the connection in a finally block. UnlockItem and DeleteLockById instead hand
 * their parameters to DataItemsDb.Execute. An item's lock is found by its Id together with the
 * LockObjectType of its NodeObjectType, so the same Id can hold separate locks under different
 * object types.
 */
using System;
using System.Collections.Generic;
using System.Data;
using prileno.CommonLib.Provider.Database;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// The lock table: which user holds an item for editing.
    /// </summary>
    public static class LockDb
    {
        /// <summary>
        /// Fills the lock fields of the item from the lock of its type's lock object type.
        /// </summary>
        public static void LoadItemLockStatus(ref TreeNodeItem item, NodeObjectType type)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectItemLock");
                provider.AddParameter("@DataId", DbType.Int32, 4, item.Id);
                provider.AddParameter("@ObjectType", DbType.Int32, 4, (int)type.LockObjectType);
                provider.ExecuteReader();
                // Locked is true only when the procedure returns a row; the other lock fields are
                // set only in that case, otherwise they keep whatever values the item already had.
                item.Locked = provider.ReadNextRow();
                if (item.Locked)
                {
                    item.LockedBy = provider.GetStringFromReader("LockedBy");
                    item.LockedDateTime = provider.GetDateTimeFromReader("LockedDateTime");
                    // The match ignores case, so a lock by "USER1" counts as held by the current
                    // user "user1".
                    item.LockedByCurrentUser = string.Equals(item.LockedBy, ConfigDb.CurrentUserName, StringComparison.OrdinalIgnoreCase);
                }
            }
            finally
            {
                // Runs after the reader has been used, whether or not it threw, so the connection
                // is closed on every path.
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Writes the item's lock state (Locked) for the current user; false when another user
        /// holds the lock.
        /// </summary>
        public static bool UpdateItemLockStatus(TreeNodeItem item, NodeObjectType type)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleUpdateItemLock");
                provider.AddParameter("@DataId", DbType.Int32, 4, item.Id);
                provider.AddParameter("@ObjectType", DbType.Int32, 4, (int)type.LockObjectType);
                provider.AddParameter("@Locked", DbType.Boolean, 1, item.Locked);
                provider.AddParameter("@Username", DbType.String, 150, ConfigDb.CurrentUserName);
                // Declared InputOutput with a start value of 0 so the procedure can write its
                // outcome back into it.
                provider.AddParameter("@Result", DbType.Int32, 4, 0, ParameterDirection.InputOutput);
                provider.ExecuteNonQuery();
                // Only a result of exactly 0 counts as success; any other value the procedure
                // leaves in @Result makes the method return false.
                return Convert.ToInt32(provider.GetOutputParameter("@Result")) == 0;
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        public static void UnlockItem(int dataId, int objectType, string externalId)
        {
            // DataItemsDb.Execute supplies the provider and runs vConsoleUnlockItem with these
            // parameters; a null externalId is sent as an empty string.
            DataItemsDb.Execute("vConsoleUnlockItem", p =>
            {
                p.AddParameter("@DataId", DbType.Int32, 4, dataId);
                p.AddParameter("@ObjectType", DbType.Int32, 4, objectType);
                p.AddParameter("@ExternalId", DbType.String, 100, externalId ?? string.Empty);
            });
        }

        public static void DeleteLockById(int lockId)
        {
            DataItemsDb.Execute("vConsoleDeleteLock", p => p.AddParameter("@LockId", DbType.Int32, 4, lockId));
        }

        /// <summary>
        /// True when an item below the parent is locked by another user. Locks the given user
        /// holds are added to lockedByUser.
        /// </summary>
        public static bool GetLockItemsForParent(List<int> lockedByUser, int parentId, ObjectTypes lockObjectType, string userLoggedOn)
        {
            // Stays false when the parent has no locks at all.
            bool lockedByOther = false;
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectLocksForParent");
                provider.AddParameter("@ParentId", DbType.Int32, 4, parentId);
                provider.AddParameter("@ObjectType", DbType.Int32, 4, (int)lockObjectType);
                provider.ExecuteReader();
                // Every row is examined; lockedByUser is only appended to, never cleared, so ids
                // already in the list are kept.
                while (provider.ReadNextRow())
                {
                    // Case-insensitive. With rows by "user1" and "USER2" and userLoggedOn "User1",
                    // the first row's LockId is added and the method returns true because of the
                    // second row.
                    if (string.Equals(provider.GetStringFromReader("LockedBy"), userLoggedOn, StringComparison.OrdinalIgnoreCase))
                    {
                        lockedByUser.Add(provider.GetInt32FromReader("LockId"));
                    }
                    else
                    {
                        lockedByOther = true;
                    }
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return lockedByOther;
        }

        /// <summary>
        /// Every lock held (LockId, item, user, date).
        /// </summary>
        public static DataTable GetAllLocks()
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectAllLocks");
                // Returns the first table of the data set; the finally block closes the connection
                // once the data set has been built.
                return provider.ExecuteDataSet().Tables[0];
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// "user (date)" of the item's lock.
        /// </summary>
        public static string GetLockDescriptionForItem(TreeNodeItem item)
        {
            // The date uses DateTime's default ToString, which is formatted in the current
            // culture.
            return item.LockedBy + " (" + item.LockedDateTime.ToString() + ")";
        }
    }
}
