using System;
using System.Collections.Generic;

namespace PlugInRDP.DataObjects
{
    /// <summary>
    /// Local resources an RDP connection redirects. An empty RdpDrives list with LocalDrives set
    /// redirects every drive.
    /// </summary>
    public class RDPLocalResourcesProperties : ICloneable
    {
        /// <summary>
        /// Where Windows key combinations apply; the order is that of the page's combo box.
        /// </summary>
        public enum RDPKeyboardMode
        {
            ApplyLocally,
            ApplyRemote,
            OnlyInFullScreen
        }

        public enum RDPRemoteAudioPlayback
        {
            Redirect,
            PlayOnServer,
            None
        }

        public enum RDPRemoteAudioRecording
        {
            RecordFromThisComputer,
            DoNotRecord
        }

        public bool ClipBoard = true;
        public bool LocalDrives;
        public List<RdpDrive> RdpDrives = new List<RdpDrive>();
        public bool DynamicLocalDrives;
        public bool PlugAndPlayDevices;
        public bool Printer = true;
        public bool Serial;
        public bool SmartCard;
        public RDPKeyboardMode KeyboardMode = RDPKeyboardMode.OnlyInFullScreen;
        public RDPRemoteAudioPlayback RemoteAudioPlayback;
        public RDPRemoteAudioRecording RemoteAudioRecording = RDPRemoteAudioRecording.DoNotRecord;

        /// <summary>
        /// A copy with its own drive list.
        /// </summary>
        public object Clone()
        {
            var clone = (RDPLocalResourcesProperties)MemberwiseClone();
            if (RdpDrives != null)
                clone.RdpDrives = RdpDrives.ConvertAll(d => (RdpDrive)d.Clone());
            return clone;
        }
    }

    /// <summary>
    /// A local drive and whether it is redirected.
    /// </summary>
    public class RdpDrive : ICloneable
    {
        public string Name = string.Empty;
        public bool Redirect;

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
