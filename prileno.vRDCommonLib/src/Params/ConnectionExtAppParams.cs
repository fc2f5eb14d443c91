/*
 * Holds an external application id and port for a connection. It supports shallow copying, and
 * value equality over its public fields, which are found by reflection.
 */
using System;

namespace prileno.vRDCommonLib.Params
{
    public class ConnectionExtAppParams : ICloneable
    {
        public int ExternalAppId;
        public int Port;

        public ConnectionExtAppParams()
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
            if (!(obj is ConnectionExtAppParams))
                return false;
            // GetFields returns both int fields, boxed, so Equals compares their values rather
            // than their references.
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionExtAppParams).GetFields())
            {
                if (!fi.GetValue(this).Equals(fi.GetValue(obj)))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Field-based hash, consistent with the field-by-field Equals.
        /// </summary>
        public override int GetHashCode()
        {
            unchecked
            {
                // unchecked lets the multiplication wrap instead of throwing in checked builds;
                // for example, ExternalAppId 2 and Port 3389 give 794 ^ 3389 = 3623.
                return (ExternalAppId * 397) ^ Port;
            }
        }
    }
}
