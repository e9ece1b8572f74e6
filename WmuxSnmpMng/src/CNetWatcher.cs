// Missing piece of the project (IpHlpApidotnet.CNetWatcher; 018 holds only its MIB_* rows), written
// from its callers (012 CTrapCatcherFromTrapService, 009 CMpTrapCatcherManager, 025 ctlTrapsViewer):
// which process holds a local UDP port. Windows: the IP helper's UDP table with owning process ids;
// elsewhere: /proc/net/udp(6) and the socket links under /proc/<pid>/fd.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;

namespace IpHlpApidotnet
{
    /// <summary>
    /// Finds which process holds a local UDP port, from the IP helper's UDP table on Windows and
    /// from /proc on other systems.
    /// </summary>
    public class CNetWatcher
    {
        /// <summary>The process bound to the UDP port of <paramref name="endPoint"/> (any address when it
        /// is Any); dwProcessId is 0 when no process holds it.</summary>
        public MIB_EXUDPROW GetProcessThatCatchPort(IPEndPoint endPoint)
        {
            // The row starts with the endpoint and an empty name, so a caller still gets a row
            // when no owner is found or the lookup fails.
            var row = new MIB_EXUDPROW { Local = endPoint, ProcessName = string.Empty };
            try
            {
                int pid = Environment.OSVersion.Platform == PlatformID.Win32NT ? FindWindows(endPoint) : FindUnix(endPoint);
                if (pid > 0)
                {
                    row.dwProcessId = pid;
                    // The process can exit between the table read and this call; GetProcessById
                    // then throws ArgumentException and the name stays empty.
                    try { row.ProcessName = Process.GetProcessById(pid).ProcessName; } catch (ArgumentException) { }
                }
            }
            catch (Exception exc)
            {
                Trace.WriteLine("CNetWatcher: " + exc.Message);
            }
            return row;
        }

        private static bool Matches(IPEndPoint wanted, IPAddress address, int port)
        {
            return port == wanted.Port &&
                   (wanted.Address.Equals(IPAddress.Any) || address.Equals(IPAddress.Any) || address.Equals(wanted.Address));
        }

        [DllImport("iphlpapi.dll")]
        private static extern int GetExtendedUdpTable(IntPtr table, ref int size, bool sort, int addressFamily, UDP_TABLE_CLASS tableClass, int reserved);

        private static int FindWindows(IPEndPoint wanted)
        {
            int size = 0;
            // The first call passes no buffer and only learns the needed byte size.
            GetExtendedUdpTable(IntPtr.Zero, ref size, false, 2, UDP_TABLE_CLASS.UDP_TABLE_OWNER_PID, 0);
            IntPtr table = Marshal.AllocHGlobal(size);
            try
            {
                // A non-zero result, for example when the table grew between the two calls, is
                // reported as no owner.
                if (GetExtendedUdpTable(table, ref size, false, 2, UDP_TABLE_CLASS.UDP_TABLE_OWNER_PID, 0) != 0) return 0;
                // The table is a 4-byte count followed by 12-byte rows, so row 2 starts at offset
                // 4 + 24 = 28.
                int count = Marshal.ReadInt32(table);
                for (int i = 0; i < count; i++)
                {
                    // MIB_UDPROW_OWNER_PID: local address, local port (network order), owning pid.
                    IntPtr rowPtr = table + 4 + i * 12;
                    var address = new IPAddress((uint)Marshal.ReadInt32(rowPtr));
                    // The port sits in network order in the low 16 bits; the mask undoes the sign
                    // of the short, so 50000 comes back as 50000 and not -15536.
                    int port = IPAddress.NetworkToHostOrder((short)Marshal.ReadInt32(rowPtr + 4)) & 0xFFFF;
                    if (Matches(wanted, address, port)) return Marshal.ReadInt32(rowPtr + 8);
                }
                return 0;
            }
            finally
            {
                Marshal.FreeHGlobal(table);
            }
        }

        [DllImport("libc", SetLastError = true)]
        private static extern int readlink(string path, byte[] buffer, int size);

        private static int FindUnix(IPEndPoint wanted)
        {
            string inode = null;
            foreach (var file in new[] { "/proc/net/udp", "/proc/net/udp6" })
            {
                if (!File.Exists(file)) continue;
                foreach (var line in File.ReadAllLines(file))
                {
                    // sl local_address rem_address st tx:rx tr:when retrnsmt uid timeout inode ...
                    var f = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    // Skips the header line, whose first field "sl" has no trailing colon.
                    if (f.Length < 10 || !f[0].EndsWith(":")) continue;
                    var local = f[1].Split(':');
                    int port = Convert.ToInt32(local[1], 16);
                    var address = local[0].Length == 8 ? new IPAddress(Convert.ToUInt32(local[0], 16)) : IPAddress.Any;
                    // Inode 0 has no socket to trace to a process.
                    if (Matches(wanted, address, port) && f[9] != "0") { inode = f[9]; break; }
                }
                if (inode != null) break;
            }
            if (inode == null) return 0;

            string target = "socket:[" + inode + "]";
            var buffer = new byte[256];
            foreach (var dir in Directory.GetDirectories("/proc"))
            {
                int pid;
                // Only directories with numeric names are processes.
                if (!int.TryParse(Path.GetFileName(dir), out pid)) continue;
                string[] fds;
                // Descriptor folders that cannot be read, such as those of other users' processes,
                // are skipped.
                try { fds = Directory.GetFiles(Path.Combine(dir, "fd")); } catch (Exception) { continue; }
                foreach (var fd in fds)
                {
                    // readlink returns the byte count with no terminator, or -1 on error.
                    int n = readlink(fd, buffer, buffer.Length);
                    if (n > 0 && Encoding.ASCII.GetString(buffer, 0, n) == target) return pid;
                }
            }
            return 0;
        }
    }
}
