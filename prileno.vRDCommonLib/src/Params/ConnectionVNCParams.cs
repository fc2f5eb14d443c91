/*
 * Holds the VNC settings of a connection: authentication, encoding, cursor, compression, proxy and
 * DSM key options. The field initializers serve as the defaults of a new instance. Clone copies it
 * shallowly, and Equals treats two instances as equal when every public field matches.
 */
using System;
using System.Text;

namespace prileno.vRDCommonLib.Params
{
    public class ConnectionVNCParams : ICloneable
    {
        public VNCAuthentication Authentication = VNCAuthentication.Prompt;
        public string Port = "5900";
        public VNCEncoding Encoding = VNCEncoding.HEXTILE;
        public bool CopyRect = false;
        public bool SharedConnection = false;
        public bool ViewOnly = false;
        public VNCCursor Cursor = VNCCursor.Local;
        public VNCCursorShape CursorShape = VNCCursorShape.NormalCursor;
        public VNCAutoSizeMode AutoSizeMode = VNCAutoSizeMode.AlwaysAdjust;
        public bool CustomCompression = false;
        public int CustomCompressionValue = 1;
        public bool JPEGCompression = false;
        public int JPEGCompressionValue = 0;
        public bool Enable8BitColor = false;
        public bool Emulate3Button = false;
        public bool SwapButtons = false;
        public bool Clipboard = true;
        public VNCProxyType ProxyType = VNCProxyType.NONE;
        public string ProxyIP = string.Empty;
        public int ProxyPort = 5900;
        public int ProxyCredentialsId = -1;
        public VNCDSMKeyStorage DSMKeyStorage = VNCDSMKeyStorage.Local;
        public string DSMKeyPath = string.Empty;
        public string DSMKeyHex = string.Empty;

        public ConnectionVNCParams()
        {
        }

        #region ICloneable Members
        public object Clone()
        {
            // All fields are value types, enums or strings, so the copy shares no mutable state
            // with the source.
            return this.MemberwiseClone();
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is ConnectionVNCParams))
                return false;
            // The loop covers every public field, including ones added later; boxed enums, ints
            // and bools compare by value, so two instances with the same settings are equal.
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionVNCParams).GetFields())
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
