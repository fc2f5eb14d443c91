/*
 * Holds SSH connection settings as public fields with these defaults: port "22", compression off,
 * session "Default Settings", no log file and no appending. Equals matches only another instance
 * of this type whose five fields are all equal.
 */
using System;

namespace PlugInSSHTelnet.DataObjects
{
    public class SSHConnectionProperties : ICloneable
    {
        public string Port = "22";
        public bool Compression = false;
        public string PuTTYSession = "Default Settings";
        public string Logfile = string.Empty;
        public bool AppendLogFile = false;

        #region ICloneable Members

        public override bool Equals(object obj)
        {
            if (!(obj is SSHConnectionProperties)) return false;
            var other = (SSHConnectionProperties) obj;
            return (Port.Equals(other.Port)) &&
                (Compression.Equals(other.Compression)) &&
                (PuTTYSession.Equals(other.PuTTYSession)) &&
                (Logfile.Equals(other.Logfile)) &&
                (AppendLogFile.Equals(other.AppendLogFile));
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public object Clone()
        {
            // A shallow copy is a full copy here, since every field is a bool or an immutable
            // string.
            return this.MemberwiseClone();
        }
        #endregion

    }
}
