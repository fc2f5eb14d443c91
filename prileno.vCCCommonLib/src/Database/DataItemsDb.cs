/*
 * Reads and writes the tree data items, their tab page assignments and their dynamically hidden
 * object types, each through one stored procedure call. Every method takes a provider from
 * GetDbProvider, sets the procedure, adds parameters and closes the connection in a finally block.
 * ReadItems, ReadInt and Execute do this for a lambda that adds the parameters, and ExtensionDb
 * also uses Execute. ReadItems maps each row to a TreeNodeItem and returns nothing in file mode,
 * while the write methods do not check the mode. Item inserts and updates record whatever name
 * ConfigDb.CurrentUserName holds at the time of the call.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using prileno.CommonLib.Provider.Database;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// The data items table (the items of the topic trees) and the tab pages assigned to each item.
    /// </summary>
    public static class DataItemsDb
    {
        /// <summary>
        /// Lets the tree initialization read items from the cache a module keeps.
        /// </summary>
        public static bool UseCacheForInitialize { get; set; }

        #region data items

        public static TreeNodeItem GetDataItemById(int id)
        {
            // In file mode ReadItems returns an empty list, so the lookup gives null there.
            List<ITreeNodeItem> list = ReadItems("vConsoleSelectDataItemById", p => p.AddParameter("@Id", DbType.Int32, 4, id));
            // The cast holds because ReadItems builds only TreeNodeItem objects; if the procedure
            // returns several rows, the first is taken.
            return list.Count > 0 ? (TreeNodeItem)list[0] : null;
        }

        /// <summary>
        /// Null when no item of that type has the name; with several matches, the first row the
        /// procedure returns wins.
        /// </summary>
        public static TreeNodeItem GetDataItemByName(ObjectTypes objectType, string name)
        {
            List<ITreeNodeItem> list = ReadItems("vConsoleSelectDataItemByName", p =>
            {
                p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
                p.AddParameter("@Name", DbType.String, 255, name);
            });
            return list.Count > 0 ? (TreeNodeItem)list[0] : null;
        }

        /// <summary>
        /// Children of the given type below a parent.
        /// </summary>
        public static List<ITreeNodeItem> GetDataItems(ObjectTypes objectType, int parentId)
        {
            return ReadItems("vConsoleSelectDataItems", p =>
            {
                p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
                p.AddParameter("@ParentId", DbType.Int32, 4, parentId);
            });
        }

        public static List<ITreeNodeItem> GetDataItemsByType(ObjectTypes objectType)
        {
            return ReadItems("vConsoleSelectDataItemsByType", p => p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType));
        }

        /// <summary>
        /// Items of the type that have the tab page assigned.
        /// </summary>
        public static List<ITreeNodeItem> GetDataItemsByType(ObjectTypes objectType, TabPageTypes tabPageType)
        {
            return ReadItems("vConsoleSelectDataItemsByTypeAndTabPage", p =>
            {
                p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
                p.AddParameter("@TabPageType", DbType.Int32, 4, (int)tabPageType);
            });
        }

        /// <summary>
        /// Loads the whole item just to test for it; in file mode this is always false because
        /// ReadItems returns no rows there.
        /// </summary>
        public static bool DataItemExist(int id)
        {
            return GetDataItemById(id) != null;
        }

        /// <summary>
        /// Copies the stored fields into the caller's object rather than replacing it, so other
        /// references to that object see the new values; Id and ObjectType are kept. When the row
        /// is gone, or in file mode, the item is left as it was.
        /// </summary>
        public static void ReloadDataItem(ref TreeNodeItem item)
        {
            TreeNodeItem stored = GetDataItemById(item.Id);
            if (stored != null)
            {
                item.Text = stored.Text;
                item.Description = stored.Description;
                item.ParentId = stored.ParentId;
                item.ExternalIdentifier = stored.ExternalIdentifier;
                item.ExtraTag = stored.ExtraTag;
                item.TemplateId = stored.TemplateId;
                item.ExtendedImageId = stored.ExtendedImageId;
                item.LastUpdate = stored.LastUpdate;
                item.LastUpdateBy = stored.LastUpdateBy;
            }
        }

        /// <summary>
        /// Stores a new item and returns its id.
        /// </summary>
        public static int InsertDataItem(TreeNodeItem item)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleInsertDataItem");
                // InputOutput parameter sent as 0; the procedure writes the new id into it, and
                // that id is read back after the call and also stored on the item.
                provider.AddParameter("@Id", DbType.Int32, 4, 0, ParameterDirection.InputOutput);
                AddItemParameters(provider, item);
                provider.ExecuteNonQuery();
                item.Id = Convert.ToInt32(provider.GetOutputParameter("@Id"));
                return item.Id;
            }
            finally
            {
                // Runs even when the insert throws, so the connection is not left open.
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Sends the same columns as the insert, keyed by the item's existing id, and again records
        /// the current user name.
        /// </summary>
        public static void UpdateDataItem(TreeNodeItem item)
        {
            Execute("vConsoleUpdateDataItem", p =>
            {
                p.AddParameter("@Id", DbType.Int32, 4, item.Id);
                AddItemParameters(p, item);
            });
        }

        public static void DeleteDataItem(int id)
        {
            Execute("vConsoleDeleteDataItem", p => p.AddParameter("@Id", DbType.Int32, 4, id));
        }

        /// <summary>
        /// Changes only the image id; ReadItems later returns it as ExtendedImageId.
        /// </summary>
        public static void UpdateDataItemImageId(int id, int imageId)
        {
            Execute("vConsoleUpdateDataItemImageId", p =>
            {
                p.AddParameter("@Id", DbType.Int32, 4, id);
                p.AddParameter("@ImageId", DbType.Int32, 4, imageId);
            });
        }

        /// <summary>
        /// The empty lambda adds no parameters; ReadInt returns the first cell of the first row.
        /// </summary>
        public static int GetObjectAmount()
        {
            return ReadInt("vConsoleSelectObjectAmount", p => { });
        }

        public static int GetObjectTypeAmount(ObjectTypes objectType)
        {
            return ReadInt("vConsoleSelectObjectTypeAmount", p => p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType));
        }

        #endregion

        #region tab pages of data items

        /// <summary>
        /// Assigns the tab page to the item; false when it has it already.
        /// </summary>
        public static bool InsertDataItemTabPage(int id, TabPageTypes tabPageType)
        {
            // Template, version and role all go in as 0, so a later duplicate check only matches
            // an assignment stored with zeros for them.
            return InsertDataItemTabPage(id, tabPageType, 0, 0, 0);
        }

        public static bool InsertDataItemTabPage(int id, TabPageTypes tabPageType, int templateId, int versionId, int roleId)
        {
            // An assignment counts as present only when all four values match. For example, the
            // same tab page with role 3 instead of 0 is inserted as a new row. The check reads the
            // whole list first and then inserts in a separate call.
            if (_SelectAllDataItemTabPages(id).Exists(p => p.TabPageType == tabPageType && p.TemplateId == templateId && p.VersionId == versionId && p.RoleId == roleId))
            {
                return false;
            }
            Execute("vConsoleInsertDataItemTabPage", p => AddTabPageParameters(p, id, tabPageType, templateId, versionId, roleId));
            return true;
        }

        public static void RemoveDataItemTabPage(int id, TabPageTypes tabPageType)
        {
            // Deletes only the assignment stored with template, version and role 0.
            RemoveDataItemTabPage(id, tabPageType, 0, 0, 0);
        }

        public static void RemoveDataItemTabPage(int id, TabPageTypes tabPageType, int templateId, int versionId, int roleId)
        {
            Execute("vConsoleDeleteDataItemTabPage", p => AddTabPageParameters(p, id, tabPageType, templateId, versionId, roleId));
        }

        /// <summary>
        /// Tab pages assigned to the item with their template, version and role.
        /// </summary>
        public static List<ExtendedTabPageParameter> _SelectAllDataItemTabPages(int id)
        {
            List<ExtendedTabPageParameter> list = new List<ExtendedTabPageParameter>();
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectDataItemTabPages");
                provider.AddParameter("@Id", DbType.Int32, 4, id);
                provider.ExecuteReader();
                while (provider.ReadNextRow())
                {
                    // One entry per row, so a tab page assigned under several templates, versions
                    // or roles appears several times.
                    list.Add(new ExtendedTabPageParameter((TabPageTypes)provider.GetInt32FromReader("TabPageType"),
                        provider.GetInt32FromReader("TemplateId"), provider.GetInt32FromReader("VersionId"), provider.GetInt32FromReader("RoleId")));
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return list;
        }

        public static List<TabPageTypes> SelectAllDataItemTabPages(int id)
        {
            // Keeps only the tab page type, so duplicates from differing template, version or role
            // stay in the list.
            return _SelectAllDataItemTabPages(id).ConvertAll(p => p.TabPageType);
        }

        /// <summary>
        /// Those of the given tab pages (TabPageType) the item shows: the object type's own pages, and
        /// the dynamic ones it has assigned; with null, all it has assigned as ExtendedTabPageParameter.
        /// </summary>
        public static ArrayList SelectDataItemTabPages(ArrayList tabPages, int id)
        {
            // Read before the null check, so even the null case costs one query.
            List<ExtendedTabPageParameter> assigned = _SelectAllDataItemTabPages(id);
            if (tabPages == null)
            {
                // This branch returns ExtendedTabPageParameter elements, while the other returns
                // the TabPageType objects passed in, so the caller must know which it asked for.
                return new ArrayList(assigned);
            }
            ArrayList result = new ArrayList();
            // Each element is cast to TabPageType, so an element of another type throws
            // InvalidCastException. Example: given A (not dynamic), B (dynamic, assigned) and C
            // (dynamic, not assigned), the result is A, B.
            foreach (TabPageType tabPage in tabPages)
            {
                // Non-dynamic pages always pass; a dynamic page passes only if some assignment of
                // the item, under any template, version or role, has its Id.
                if (!tabPage.IsDynamic || assigned.Exists(p => p.TabPageType == tabPage.Id))
                {
                    result.Add(tabPage);
                }
            }
            return result;
        }

        #endregion

        #region dynamically hidden object types

        /// <summary>
        /// Object types stored as hidden for the item, one entry per row in the order the procedure
        /// returns them.
        /// </summary>
        public static List<ObjectTypes> GetDynamicHideObjectTypes(int id)
        {
            List<ObjectTypes> list = new List<ObjectTypes>();
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand("vConsoleSelectDynamicHideObjectTypes");
                provider.AddParameter("@Id", DbType.Int32, 4, id);
                provider.ExecuteReader();
                while (provider.ReadNextRow())
                {
                    list.Add((ObjectTypes)provider.GetInt32FromReader("ObjectType"));
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return list;
        }

        /// <summary>
        /// Adds one row per call and does not check whether the type is already stored for the
        /// item.
        /// </summary>
        public static void InsertDynamicHideObjectTypes(int id, ObjectTypes objectType)
        {
            Execute("vConsoleInsertDynamicHideObjectType", p =>
            {
                p.AddParameter("@Id", DbType.Int32, 4, id);
                p.AddParameter("@ObjectType", DbType.Int32, 4, (int)objectType);
            });
        }

        /// <summary>
        /// Removes every hidden object type of the item, not a single one.
        /// </summary>
        public static void DeleteDynamicHideObjectTypes(int id)
        {
            Execute("vConsoleDeleteDynamicHideObjectTypes", p => p.AddParameter("@Id", DbType.Int32, 4, id));
        }

        #endregion

        #region helpers

        /// <summary>
        /// Shared by insert and update so both send the same column set. A null Description,
        /// ExternalId or ExtraTag goes in as an empty string, while Name takes item.Text as it is.
        /// </summary>
        private static void AddItemParameters(IDbProvider provider, TreeNodeItem item)
        {
            provider.AddParameter("@ParentId", DbType.Int32, 4, item.ParentId);
            provider.AddParameter("@ObjectType", DbType.Int32, 4, (int)item.ObjectType);
            provider.AddParameter("@Name", DbType.String, 255, item.Text);
            provider.AddParameter("@Description", DbType.String, 4000, item.Description ?? string.Empty);
            provider.AddParameter("@ExternalId", DbType.String, 100, item.ExternalIdentifier ?? string.Empty);
            provider.AddParameter("@ExtraTag", DbType.String, 255, item.ExtraTag ?? string.Empty);
            provider.AddParameter("@TemplateId", DbType.Int32, 4, item.TemplateId);
            // The current user name, which is an empty string until something sets it.
            provider.AddParameter("@Username", DbType.String, 150, ConfigDb.CurrentUserName);
        }

        /// <summary>
        /// Used by both insert and delete, so the row is identified by the same five values.
        /// </summary>
        private static void AddTabPageParameters(IDbProvider provider, int id, TabPageTypes tabPageType, int templateId, int versionId, int roleId)
        {
            provider.AddParameter("@Id", DbType.Int32, 4, id);
            provider.AddParameter("@TabPageType", DbType.Int32, 4, (int)tabPageType);
            provider.AddParameter("@TemplateId", DbType.Int32, 4, templateId);
            provider.AddParameter("@VersionId", DbType.Int32, 4, versionId);
            provider.AddParameter("@RoleId", DbType.Int32, 4, roleId);
        }

        private static List<ITreeNodeItem> ReadItems(string procedure, Action<IDbProvider> parameters)
        {
            List<ITreeNodeItem> list = new List<ITreeNodeItem>();
            // file mode has no data items table: its items are the modules' own (dynamic) items
            if (GetXmlConfiguration.FileMode)
            {
                return list;
            }
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand(procedure);
                parameters(provider);
                provider.ExecuteReader();
                // Columns are read by name; the ImageId column lands in ExtendedImageId and Name
                // in Text.
                while (provider.ReadNextRow())
                {
                    TreeNodeItem item = new TreeNodeItem();
                    item.Id = provider.GetInt32FromReader("Id");
                    item.ParentId = provider.GetInt32FromReader("ParentId");
                    item.ObjectType = (ObjectTypes)provider.GetInt32FromReader("ObjectType");
                    item.Text = provider.GetStringFromReader("Name");
                    item.Description = provider.GetStringFromReader("Description");
                    item.ExternalIdentifier = provider.GetStringFromReader("ExternalId");
                    item.ExtraTag = provider.GetStringFromReader("ExtraTag");
                    item.TemplateId = provider.GetInt32FromReader("TemplateId");
                    item.ExtendedImageId = provider.GetInt32FromReader("ImageId");
                    item.LastUpdate = provider.GetDateTimeFromReader("LastUpdate");
                    item.LastUpdateBy = provider.GetStringFromReader("LastUpdateBy");
                    list.Add(item);
                }
            }
            finally
            {
                provider.CloseConnection();
            }
            return list;
        }

        /// <summary>
        /// Expects at least one row: an empty result makes Rows[0] throw, and the finally block
        /// still closes the connection.
        /// </summary>
        private static int ReadInt(string procedure, Action<IDbProvider> parameters)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand(procedure);
                parameters(provider);
                return Convert.ToInt32(provider.ExecuteDataSet().Tables[0].Rows[0][0]);
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        /// <summary>
        /// Internal so ExtensionDb can run its procedure through it. It does no file or offline
        /// mode check, so callers that need one test the mode themselves, as ExtensionDb does.
        /// </summary>
        internal static void Execute(string procedure, Action<IDbProvider> parameters)
        {
            IDbProvider provider = GetDbProvider.GetProvider();
            try
            {
                provider.SetCommand(procedure);
                parameters(provider);
                provider.ExecuteNonQuery();
            }
            finally
            {
                provider.CloseConnection();
            }
        }

        #endregion
    }
}
