/*
 * Holds Telnet connection settings, with port "23" and session "Default Settings" by default;
 * Equals needs both fields to be equal.
 */
using System;

namespace PlugInSSHTelnet.DataObjects
{
    public class TelnetConnectionProperties : ICloneable
    {
        public string Port = "23";
        public string PuTTYSession = "Default Settings";

        #region ICloneable Members

        public override bool Equals(object obj)
        {
            if (!(obj is TelnetConnectionProperties)) return false;
            var other = (TelnetConnectionProperties) obj;
            return (Port.Equals(other.Port)) &&
                (PuTTYSession.Equals(other.PuTTYSession));
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public object Clone()
        {
            // Both fields are immutable strings, so the shallow copy shares nothing mutable with
            // the original.
            return this.MemberwiseClone();
        }
        #endregion
    }
}
