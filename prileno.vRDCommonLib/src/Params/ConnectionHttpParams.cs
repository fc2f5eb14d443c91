using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionHttpParams : ICloneable
    {

        public ConnectionHttpParams()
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
            if (!(obj is ConnectionHttpParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionHttpParams).GetFields())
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
