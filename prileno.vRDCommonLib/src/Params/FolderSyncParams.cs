/*
 * Holds the synchronisation settings of one folder as public fields, and FolderParams clones it
 * along with itself. Every field is an enum, int, bool or string, so the memberwise Clone gives a
 * fully separate copy.
 */
using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class FolderSyncParams : ICloneable
    {
        public FolderSyncType Type = FolderSyncType.None;
        public FolderSyncMethod Method = FolderSyncMethod.Manual;
        public string Source = string.Empty;
        public int CredId = 0;
        public string Excludes = string.Empty;
        /// <summary>
        /// Name of the field that identifies a synchronised item (see the Folder*SyncField enums).
        /// </summary>
        public string Field = string.Empty;
        public bool FolderStructure = false;
        public FolderSyncDeleteOptions DeleteOption = FolderSyncDeleteOptions.DeleteItems;
        public FolderADSyncNameMapping NameMapping = FolderADSyncNameMapping.Name;

        public FolderSyncParams()
        {
        }

        #region ICloneable Members
        public object Clone()
        {
            return this.MemberwiseClone();
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is FolderSyncParams))
                return false;
            // Compares each public field with Equals. Enums and strings compare by value, so two
            // newly built instances are equal.
            foreach (System.Reflection.FieldInfo fi in typeof(FolderSyncParams).GetFields())
            {
                if (!fi.GetValue(this).Equals(fi.GetValue(obj)))
                    return false;
            }
            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
