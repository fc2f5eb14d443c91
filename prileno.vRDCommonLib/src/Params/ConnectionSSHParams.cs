/*
 * Holds SSH connection settings, with defaults of session "Default Settings", no compression and
 * port "22" kept as a string. Equals compares every public field by reflection.
 */
using System;

namespace prileno.vRDCommonLib.Params
{
    public class ConnectionSSHParams : ICloneable
    {
        public string PuTTYSession = "Default Settings";
        public bool Compression = false;
        public string Port = "22";

        public ConnectionSSHParams()
        {
        }

        #region ICloneable Members
        /// <summary>
        /// Every field is a string or a bool, so the memberwise copy shares only immutable strings
        /// with the source.
        /// </summary>
        public object Clone()
        {
            return this.MemberwiseClone();
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is ConnectionSSHParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionSSHParams).GetFields())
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
