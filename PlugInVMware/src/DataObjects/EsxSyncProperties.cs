/*
 * Groups the settings of one ESX sync: host name, credential id, sync type, compare field, delete
 * option, mapping and last sync time. Equals compares all seven fields, and Clone makes a
 * member-wise copy of them.
 */
using System;

namespace PlugInVMware.DataObjects
{
    public class EsxSyncProperties : ICloneable
    {
        public string				EsxHost;
        public Guid					CredId;
        public SyncType				SyncType;
        public SyncField			CompareField;
        public CloudAdminCommon.Helper.SyncOptions.SyncDeleteOptions	DeleteOption;
        /// <summary>
        /// Starts at DateTime.MinValue, the earliest DateTime, until a time is assigned.
        /// </summary>
        public DateTime				LastSync = DateTime.MinValue;
        public SyncMapping			Mapping;

        public override bool Equals(object obj)
        {
            if(!(obj is EsxSyncProperties)) return false;
            EsxSyncProperties esx = (EsxSyncProperties) obj;
            // The static string.Equals treats two null host names as equal and a null name against
            // a non-null one as unequal, without throwing.
            return string.Equals(this.EsxHost, esx.EsxHost) &&
                this.CredId.Equals(esx.CredId) &&
                this.SyncType.Equals(esx.SyncType) &&
                this.CompareField.Equals(esx.CompareField) &&
                this.Mapping.Equals(esx.Mapping) &&
                this.DeleteOption.Equals(esx.DeleteOption) &&
                this.LastSync.Equals(esx.LastSync);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
        
        #region ICloneable Members

        public object Clone()
        {
            return this.MemberwiseClone();
        }

        #endregion
    }
}
