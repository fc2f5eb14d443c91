// Stand-in for the maker's shared library prileno.WinCommonLibC (Wake-on-LAN magic packets); written from the callers in this program.
using System;
using System.Globalization;
using System.Net;
using System.Net.Sockets;

namespace prileno.WinCommonLibC.Networking
{
    /// <summary>
    /// Sends the magic packet (six bytes 0xFF, then the MAC address sixteen times) to the local
    /// network's broadcast address on UDP port 9.
    /// </summary>
    public static class WakeOnLan
    {
        /// <summary>False when the MAC address is no address or the packet could not be sent.</summary>
        public static bool SendWakeOnLan(string macAddress)
        {
            try
            {
                new CWakeOnLan(macAddress, 9, IPAddress.Broadcast).WakeUp();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        internal static byte[] MagicPacket(string macAddress)
        {
            string hex = macAddress.Replace(":", string.Empty).Replace("-", string.Empty);
            if (hex.Length != 12)
            {
                throw new FormatException("'" + macAddress + "' is no MAC address.");
            }
            byte[] packet = new byte[17 * 6];
            for (int i = 0; i < 6; i++)
            {
                packet[i] = 0xFF;
                byte part = byte.Parse(hex.Substring(i * 2, 2), NumberStyles.HexNumber);
                for (int repeat = 1; repeat <= 16; repeat++)
                {
                    packet[repeat * 6 + i] = part;
                }
            }
            return packet;
        }
    }

    /// <summary>
    /// Wakes one machine by sending the magic packet to the given address and port.
    /// </summary>
    public class CWakeOnLan
    {
        private readonly byte[] m_Packet;
        private readonly IPEndPoint m_Target;

        public CWakeOnLan(string macAddress, int port, IPAddress address)
        {
            m_Packet = WakeOnLan.MagicPacket(macAddress);
            m_Target = new IPEndPoint(address, port);
        }

        public void WakeUp()
        {
            using (UdpClient client = new UdpClient())
            {
                client.EnableBroadcast = true;
                client.Send(m_Packet, m_Packet.Length, m_Target);
            }
        }
    }
}
