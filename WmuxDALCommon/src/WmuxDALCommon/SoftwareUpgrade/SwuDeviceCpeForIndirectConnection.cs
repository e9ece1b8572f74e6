/*
 * Holds the session id, name and IP of a CPE reached through another unit; the constructor sets
 * all three, and each can be reassigned afterwards.
 */
using WmuxDALIntefaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceCpeForIndirectConnection : ISwuDeviceCpeForIndirectConnection
    {
        public string SessionId { get; set; }

        public string Name { get; set; }

        public string Ip { get; set; }

        public SwuDeviceCpeForIndirectConnection(string sessionId, string name, string ip)
        {
            this.SessionId = sessionId;
            this.Name = name;
            this.Ip = ip;
        }
    }
}
