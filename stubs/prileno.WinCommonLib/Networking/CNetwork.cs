// Stand-in for the maker's shared library prileno.WinCommonLib (name resolution); written from the callers in this program.
using System.Net;
using System.Net.Sockets;

namespace prileno.WinCommonLib.Networking
{
    public static class CNetwork
    {
        /// <summary>
        /// The IPv4 address of a computer name (or the address itself when one is given); the
        /// first address of any kind when the name has no IPv4 address.
        /// </summary>
        public static IPAddress GetIpAddressFromComputerName(string computerName)
        {
            IPAddress address;
            if (IPAddress.TryParse(computerName, out address))
            {
                return address;
            }
            IPAddress[] addresses = Dns.GetHostAddresses(computerName);
            foreach (IPAddress candidate in addresses)
            {
                if (candidate.AddressFamily == AddressFamily.InterNetwork)
                {
                    return candidate;
                }
            }
            return addresses[0];
        }
    }
}
