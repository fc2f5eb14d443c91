using System;
using System.Collections.Generic;
using CloudAdminAPI.DataObjects;
using CloudAdminAPI.Interfaces;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// The program's store of connections, credentials, folders and external applications, seen as items.
    /// The program's store lies above this assembly (it uses the plug-ins), so DataAccessor loads the class
    /// that implements this from the assembly CloudAdminStore beside it, as the program loads its modules.
    /// </summary>
    public interface IItemStore
    {
        /// <summary>
        /// Opens the store of the configuration loaded last; what is held in memory is dropped.
        /// </summary>
        void Open();

        IBaseItem Get(Guid itemId);

        /// <summary>
        /// The children of an item (Guid.Empty: the root folders; only folders have any), or null when it doesn't exist.
        /// </summary>
        List<IBaseItem> GetChilds(Guid parentItemId);

        /// <summary>
        /// Updates the item, or creates it below its parent and writes the id it got into it.
        /// </summary>
        bool Set(IBaseItem item);

        bool Remove(Guid itemId);

        /// <summary>
        /// The properties the store holds for the item's role, over those given as XML; null when the store
        /// holds none of this role for the item.
        /// </summary>
        string PropertiesGet(Guid itemId, Guid propertiesId, string xmlData);

        /// <summary>
        /// Stores what the store holds of the properties and returns the XML of the rest; null when the store
        /// holds none of this role for the item.
        /// </summary>
        string PropertiesSet(PropertiesItemData data);

        /// <summary>
        /// Holds the changes until EndTransaction, which writes them or drops them.
        /// </summary>
        void StartTransaction();

        void EndTransaction(bool commit);

        /// <summary>
        /// The connection history (History) or the server logbook of the connection, or of every connection for
        /// Guid.Empty (Computer), as the store keeps them.
        /// </summary>
        List<LogItem> LogsGet(LogTypes logType, Guid itemId);
    }
}
