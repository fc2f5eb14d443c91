/*
 * Holds an ESX access flag and a credential Guid, treats two instances as equal when both values
 * match, and copies an instance with a member-wise clone.
 */
using System;

namespace PlugInVMware.DataObjects
{
    [Serializable]
    public class EsxAccessProperties : ICloneable
    {
        /// <summary>
        /// Starts as true, while CredId starts as Guid.Empty.
        /// </summary>
        public bool UseSyncCreds = true;
        public Guid CredId;

        public override bool Equals(object obj)
        {
            // Null and any other type yield false, because the is test fails for them.
            if (!(obj is EsxAccessProperties)) return false;
            EsxAccessProperties esx = (EsxAccessProperties)obj;
            return UseSyncCreds.Equals(esx.UseSyncCreds) &&
                CredId.Equals(esx.CredId);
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
