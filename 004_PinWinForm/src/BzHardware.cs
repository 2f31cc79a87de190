/*
 * Finds a local IPv4 address for this machine as text, falling back to the loopback address.
 */
using System.Linq;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace Pin.WinForm
{
    /// <summary>
    /// 本机硬件信息
    /// </summary>
    public static class BzHardware
    {
        /// <summary>本机的第一个非回环 IPv4 地址，没有时为 127.0.0.1</summary>
        public static string GetLocalIp()
        {
            try
            {
                // Keeps interfaces that are up and not loopback, in the order the system lists
                // them, and picks the first IPv4 unicast address; IPv6 addresses are skipped.
                var ip = NetworkInterface.GetAllNetworkInterfaces()
                    .Where(n => n.OperationalStatus == OperationalStatus.Up && n.NetworkInterfaceType != NetworkInterfaceType.Loopback)
                    .SelectMany(n => n.GetIPProperties().UnicastAddresses)
                    .FirstOrDefault(a => a.Address.AddressFamily == AddressFamily.InterNetwork);
                return ip != null ? ip.Address.ToString() : "127.0.0.1";
            }
            catch
            {
                return "127.0.0.1";
            }
        }
    }
}
