using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionCredentialsParams : ICloneable
    {
        public CredentialsUsage CredentialsUsage = CredentialsUsage.Inherit;
        /// <summary>
        /// Credentials used with CredentialsUsage.Personal.
        /// </summary>
        public int CredentialsId = 0;
        /// <summary>
        /// Credentials used with CredentialsUsage.Default.
        /// </summary>
        public int DefaultCredId = 0;

        public ConnectionCredentialsParams()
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
            if (!(obj is ConnectionCredentialsParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionCredentialsParams).GetFields())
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
