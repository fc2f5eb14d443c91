// Stand-in for the maker's shared library prileno.WinCommonLib (network adapter data); written from the callers in this program.
using System;

namespace prileno.WinCommonLib.Networking
{
    /// <summary>
    /// The addresses and state of one network adapter. A new adapter holds nulls, 0 and false;
    /// Clear sets every text to empty, every number to 0 and every flag to false.
    /// </summary>
    [Serializable]
    public class NetworkAdapter : ICloneable
    {
        public string Identifier;
        public string ObjectID;
        public string Description;
        public string MACAddress;
        public string Status;
        public int Order;
        public string IP_v4;
        public string Subnetmask_v4;
        public string Gateway_v4;
        public string IP_v6;
        public string Subnetmask_v6;
        public string Gateway_v6;
        public bool Primary;
        public bool PXE;
        public bool DeleteAdapter;

        public void Clear()
        {
            Identifier = string.Empty;
            ObjectID = string.Empty;
            Description = string.Empty;
            MACAddress = string.Empty;
            Status = string.Empty;
            Order = 0;
            IP_v4 = string.Empty;
            Subnetmask_v4 = string.Empty;
            Gateway_v4 = string.Empty;
            IP_v6 = string.Empty;
            Subnetmask_v6 = string.Empty;
            Gateway_v6 = string.Empty;
            Primary = false;
            PXE = false;
            DeleteAdapter = false;
        }

        public object Clone()
        {
            return MemberwiseClone();
        }

        /// <summary>A copy of the same type with the same values.</summary>
        public NetworkAdapter Copy()
        {
            return (NetworkAdapter)MemberwiseClone();
        }
    }
}
