using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionICAParams : ICloneable
    {
        public string Port = "1494";
        public ICAEncryption Encryption = ICAEncryption.Basic;
        public bool LocalDrives = false;
        public bool Printer = false;
        public bool LPTPort = false;
        public bool COMPort = false;
        public bool SmartSizing = false;
        public bool Compression = true;
        public bool BitmapCaching = true;
        public bool Queue = false;
        public bool SessionReliability = true;
        public ICARemoteAudio RemoteAudio = ICARemoteAudio.Off;
        public ICAColorDepth ColorDepth = ICAColorDepth.Colors16Bit;

        public ConnectionICAParams()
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
            if (!(obj is ConnectionICAParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionICAParams).GetFields())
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
