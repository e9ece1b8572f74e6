// Missing piece of the project, written from MIB_EXTCPTABLE and its UDP twin MIB_EXUDPROW: one
// row of the extended TCP table (state, both end points, owning process).
using System.Net;
using System.Runtime.InteropServices;

namespace IpHlpApidotnet
{
    [StructLayout(LayoutKind.Sequential)]
    public struct MIB_EXTCPROW
    {
        public string StrgState;
        public int iState;
        public IPEndPoint Local;
        public IPEndPoint Remote;
        public int dwProcessId;
        public string ProcessName;
    }
}
