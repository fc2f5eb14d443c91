/*
 * Wraps one ESX host Guid; two instances are equal when their host ids match, and Clone returns a
 * member-wise copy.
 */
using System;

namespace PlugInVMware.DataObjects
{
    public class EsxMachineProperties : ICloneable
    {
        /// <summary>
        /// Starts as Guid.Empty until a host id is assigned.
        /// </summary>
        public Guid EsxHostId = Guid.Empty;

        public override bool Equals(object obj)
        {
            if (!(obj is EsxMachineProperties)) return false;
            EsxMachineProperties esx = (EsxMachineProperties)obj;
            return this.EsxHostId.Equals(esx.EsxHostId);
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
