using System;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace EvneNo
{
    /// <summary>
    /// Converts IP and MAC addresses between their text and byte forms.
    /// </summary>
    public static class ConversionHelper
    {
        /// <summary>
        /// Parses an IPv4 address; null when the text is not one (an IPv6 address too).
        /// </summary>
        public static byte[] ParseIPAddress(string address)
        {
            IPAddress ip;
            if (string.IsNullOrEmpty(address) || !IPAddress.TryParse(address.Trim(), out ip) || ip.AddressFamily != AddressFamily.InterNetwork)
                return null;

            return ip.GetAddressBytes();
        }

        public static string IPAddressToString(byte[] address)
        {
            return new IPAddress(address).ToString();
        }

        /// <summary>
        /// Parses a MAC address written with '-', ':' or no separators; null when the text is not one.
        /// </summary>
        public static byte[] ParseMacAddress(string address)
        {
            if (string.IsNullOrEmpty(address))
                return null;

            string hex = address.Trim().Replace("-", string.Empty).Replace(":", string.Empty).ToUpperInvariant();
            if (hex.Length != 12 || !hex.All(Uri.IsHexDigit))
                return null;

            return PhysicalAddress.Parse(hex).GetAddressBytes();
        }

        public static string MacAddressToString(byte[] address)
        {
            return string.Join("-", address.Select(b => b.ToString("X2")).ToArray());
        }
    }
}
