using System.Data;
using prileno.vCCAPI.Common;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Database
{
    /// <summary>
    /// Extension values of data items (values a module keeps for an item under an extension type).
    /// </summary>
    public class ExtensionDb : IDataItemExtensions
    {
        /// <summary>
        /// Replaces the item's values of the extension type.
        /// </summary>
        public void SetDataItemExtensions(int dataItemId, int extensionType, string[] values)
        {
            if (GetXmlConfiguration.FileMode || GetXmlConfiguration.OfflineMode)
            {
                return;
            }
            DataItemsDb.Execute("vConsoleSetDataItemExtensions", p =>
            {
                p.AddParameter("@DataId", DbType.Int32, 4, dataItemId);
                p.AddParameter("@ExtensionType", DbType.Int32, 4, extensionType);
                p.AddParameter("@Values", DbType.String, 4000, string.Join(",", values ?? new string[0]) + ",");
            });
        }
    }
}
