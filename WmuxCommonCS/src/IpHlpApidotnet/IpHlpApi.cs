/*
 * Declares managed shapes for TCP and UDP connection tables and rows in basic, owner-PID and
 * owner-module forms. It also declares a UDP statistics block and the selector for the UDP table
 * class. Each table pairs an entry count with an array of rows. The rows hold endpoints as
 * IPEndPoint objects rather than raw address and port numbers, and some add strings for state and
 * process name.
 */
using System;
using System.Runtime.InteropServices;
using System.Net;


namespace IpHlpApidotnet
{
    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_TCPTABLE
    {
        /// <summary>
        /// Nothing here ties dwNumEntries to table.Length, so whoever fills the struct has to keep
        /// them equal.
        /// </summary>
        public Int32 dwNumEntries;
        public MIB_TCPROW[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_TCPROW
    {
        public string StrgState;
        public int iState;
        public IPEndPoint Local;
        public IPEndPoint Remote;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_TCPTABLE_OWNER_PID
    {
        public Int32 dwNumEntries;
        public MIB_TCPROW_OWNER_PID[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_TCPROW_OWNER_PID
    {
        public int dwState;
        public IPEndPoint Local;
        public IPEndPoint Remote;
        public int dwOwningPid;
        public string State;

        public string ProcessName;
    }

    [StructLayout(LayoutKind.Sequential)]
        public struct MIB_TCPTABLE_OWNER_MODULE
    {
        /// <summary>
        /// The count is unsigned here, unlike the Int32 counts of the basic and owner-PID tables.
        /// </summary>
        public UInt32 dwNumEntries;
        public MIB_TCPROW_OWNER_MODULE[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
        public struct MIB_TCPROW_OWNER_MODULE
    {
        public UInt32 dwState;
        public IPEndPoint Local;
        public IPEndPoint Remote;
        public UInt32 dwOwningPid;
        /// <summary>
        /// The creation timestamp is UInt32 in this TCP row but Int64 in the UDP module row.
        /// </summary>
        public UInt32 liCreateTimestamp;
        /// <summary>
        /// SizeConst of 16 applies only when the struct is marshaled; a managed array assigned
        /// directly can have any length.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = TCPIP_OWNING_MODULE_SIZE)]
        public UInt64[] OwningModuleInfo;
        public const int TCPIP_OWNING_MODULE_SIZE = 16;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_EXTCPTABLE
    {
        public int dwNumEntries;
        public MIB_EXTCPROW[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPTABLE
    {
        public Int32 dwNumEntries;
        public MIB_UDPROW[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPROW
    {
        public IPEndPoint Local;
    }

    [StructLayout(LayoutKind.Sequential)]

    public struct _MIB_UDPTABLE_OWNER_MODULE
    {
        public UInt32 dwNumEntries;
        public MIB_UDPROW_OWNER_MODULE[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPTABLE_OWNER_PID
    {
        public Int32 dwNumEntries;
        public MIB_UDPROW_OWNER_PID[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPROW_OWNER_PID
    {
        public IPEndPoint Local;
        public int dwOwningPid;
        public string ProcessName;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPROW_OWNER_MODULE
    {
        public IPEndPoint Local;
        public UInt32 dwOwningPid;
        public Int64 liCreateTimestamp;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = TCPIP_OWNING_MODULE_SIZE)]
        public UInt64[] OwningModuleInfo;
        public const int TCPIP_OWNING_MODULE_SIZE = 16;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_EXUDPTABLE
    {
        public int dwNumEntries;
        public MIB_EXUDPROW[] table;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_EXUDPROW
    {
        public IPEndPoint Local;
        public int dwProcessId;
        public string ProcessName;
    }

    /// <summary>
    /// Values 0 to 2 pick the basic, owner-PID or owner-module UDP table, matching the three row
    /// shapes declared above.
    /// </summary>
    public enum UDP_TABLE_CLASS
    {
        UDP_TABLE_BASIC = 0,
        UDP_TABLE_OWNER_PID = 1,
        UDP_TABLE_OWNER_MODULE = 2
    }

    /// <summary>
    /// Five Int32 counters covering datagrams received and sent, datagrams for ports with no
    /// listener, receive errors, and address entries.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_UDPSTATS
    {
        public int dwInDatagrams;
        public int dwNoPorts;
        public int dwInErrors;
        public int dwOutDatagrams;
        public int dwNumAddrs;
    }
}
