using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionRDPAdvancedParams : ICloneable
    {
        public TSGUsageMethod TSGUsageMethod = TSGUsageMethod.DoNotUse;
        public string TSGServerName = string.Empty;
        public bool TSGBypass = true;
        public int TSGCredentialsId = 0;
        public TSGCredMode TSGCredMode = TSGCredMode.Auto;
        public AuthenticationLevel AuthenticationLevel = AuthenticationLevel.NoAuthentication;
        public bool UseStartProgram = false;
        public string StartProgram = string.Empty;
        public string WorkDir = string.Empty;

        public ConnectionRDPAdvancedParams()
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
            if (!(obj is ConnectionRDPAdvancedParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionRDPAdvancedParams).GetFields())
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
