// Stand-in for SecureBlackbox's SBSocket and SBSSLCommon: socket bindings and peer address, and
// the TLS event types of the FTPS client (certificate check, TLS error).
using SBX509;

namespace SBSocket
{
    /// <summary>Local address and port (range) a client socket binds to; 0 means any.</summary>
    public class TElClientSocketBinding
    {
        public string LocalIntfAddress { get; set; }
        public int Port { get; set; }
        public int PortRangeFrom { get; set; }
        public int PortRangeTo { get; set; }
    }

    /// <summary>The connected socket of a server session: the peer's address and port.</summary>
    public class TElSocket
    {
        public string RemoteAddress { get; internal set; }
        public int Port { get; internal set; }
    }
}

namespace SBSSLCommon
{
    public delegate void TSBCertificateValidateEvent(object Sender, TElX509Certificate X509Certificate, ref bool Validate);

    public delegate void TSBErrorEvent(object Sender, int ErrorCode, bool Fatal, bool Remote);
}
