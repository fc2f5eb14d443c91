using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionTelnetParams : ICloneable
    {
        public string PuTTYSession = "Default Settings";
        public string Port = "23";

        public ConnectionTelnetParams()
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
            if (!(obj is ConnectionTelnetParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionTelnetParams).GetFields())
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
