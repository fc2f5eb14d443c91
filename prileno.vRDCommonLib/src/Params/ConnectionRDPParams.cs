using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionRDPParams : ICloneable
    {
        public string Port = "3389";
        public bool Console = false;
        public bool Compression = true;
        public bool UseMultimon = false;
        public bool DisableCredSspSupport = false;
        public bool DisplayConnectionBar = true;
        public bool ClipBoard = true;
        public bool Printer = false;
        public bool Serial = false;
        public bool LocalDrives = false;
        public bool PlugAndPlayDevices = false;
        public bool SmartCard = false;
        public bool DesktopBackground = false;
        public bool WindowDrag = false;
        public bool Themes = true;
        public bool BitmapCaching = true;
        public bool ReconnectIfDropped = true;
        public bool DirectX = false;
        public bool EnableDesktopComposition = false;
        public bool SmartSizing = false;
        public bool EnableFontSmoothing = false;
        public RDPRemoteAudioPlayback RemoteAudioPlayback = RDPRemoteAudioPlayback.Redirect;
        public RDPRemoteAudioRecording RemoteAudioRecording = RDPRemoteAudioRecording.DoNotRecord;
        public RDPKeyboardMode KeyboardMode = RDPKeyboardMode.OnlyInFullScreen;
        public RDPColorDepth ColorDepth = RDPColorDepth.ColorDepth16bpp;

        public ConnectionRDPParams()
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
            if (!(obj is ConnectionRDPParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionRDPParams).GetFields())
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
