/*
 * Relays UDP datagrams between a management station and a target device through two sockets bound
 * to ports chosen by the system. Datagrams arriving on the proxy socket go out from the target
 * socket to RemoteEndPoint, and their sender is kept in NMSEndPoint. Anything the target socket
 * receives is sent back from the proxy socket to that last sender, and the responder is kept in
 * ActualRemoteEndPoint. Sockets, buffers and endpoints are static, shared by the single instance
 * StartProxy creates. Each receive callback re-arms itself while its socket is still the current
 * one, so Dispose ends both loops.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using WmuxCommonCS;

namespace WmuxSnmpMng
{
    class CSNMPProxy : IDisposable
    {
        /// <summary>
        /// One fixed buffer per direction, reused for every receive on that socket; datagrams are
        /// handled up to 2048 bytes.
        /// </summary>
        static private byte[] m_bufferProxy = new byte[2048];
        static private byte[] m_bufferTarget = new byte[2048];

        static private Socket m_proxySocket = null;
        static private Socket m_targetSocket = null;

        static private CSNMPProxy m_instance = null; // Singleton

        static private EndPoint m_NMSEndPoint = null;
        /// <summary>
        /// Destination for forwarded requests; replies from other addresses don't overwrite it,
        /// because Target_EndReceive receives into a separate endpoint.
        /// </summary>
        static internal EndPoint RemoteEndPoint
        {
            get { return m_RemoteEndPoint; }
            set { m_RemoteEndPoint = value; }
        }
        static private EndPoint m_RemoteEndPoint     = null;
        static private EndPoint m_ActualRemoteEndPoint = null;
        static internal EndPoint NMSEndPoint
        {
            get { return m_NMSEndPoint; }
            set { m_NMSEndPoint = value; }
        }
        /// <summary>
        /// Port the system assigned to the proxy socket at Bind, which the station must address; it
        /// throws once Dispose has set the socket to null.
        /// </summary>
        static internal int LocalPort
        {
            get {
                IPEndPoint pIp = (IPEndPoint)m_proxySocket.LocalEndPoint;
                
                return pIp.Port;
            }
        }
        static internal EndPoint ActualRemoteEndPoint
        {
            get { return m_ActualRemoteEndPoint; }
        }

        private CSNMPProxy()
        {
            Init();
        }

        ~CSNMPProxy()
        {
            // Only the registered instance closes the sockets, since they are static and shared.
            if (m_instance == this)
            {
                m_instance.Dispose();
            }
        }

        private void Init()
        {
            {
                try
                {
                    m_proxySocket = new Socket(AddressFamily.InterNetwork,
                        SocketType.Dgram,
                        ProtocolType.Udp);
                    m_targetSocket = new Socket(AddressFamily.InterNetwork,
                        SocketType.Dgram,
                        ProtocolType.Udp);

                    // Lets RemoteEndPoint be a broadcast address.
                    m_targetSocket.EnableBroadcast = true;

                    // Applied before the first receive so that an ICMP port-unreachable answer to
                    // an earlier send doesn't make the next receive fail with a connection reset.
                    IgnoreICMPPortUnreachable(m_proxySocket);
                    IgnoreICMPPortUnreachable(m_targetSocket);

                    m_proxySocket.Bind(new IPEndPoint(IPAddress.Any, 0));
                    m_targetSocket.Bind(new IPEndPoint(IPAddress.Any, 0));

                    m_proxySocket.BeginReceiveFrom(m_bufferProxy, 0, m_bufferProxy.Length, SocketFlags.None, ref m_NMSEndPoint, new AsyncCallback(ProxySocket_EndReceive), m_proxySocket);
                    m_targetSocket.BeginReceiveFrom(m_bufferTarget, 0, m_bufferTarget.Length, SocketFlags.None, ref m_RemoteEndPoint, new AsyncCallback(Target_EndReceive), m_targetSocket);
                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }

            }
        }

        // IGNORE SOCKET EXP BY IP ADDRESS 
        //. By setting sioUDPConnReset to false. 
        private static void IgnoreICMPPortUnreachable(Socket p_socket)
        {
            try
            {

                //SIO_UDP_CONNRESET = _WSAIOW(IOC_VENDOR,12)
                //_WSAIOW(x,y) = (IOC_IN|(x)|(y))
                //IOC_VENDOR = 0x18000000
                //IOC_IN = 0x80000000
                uint IOC_IN = 0x80000000;
                uint IOC_VENDOR = 0x18000000;
                // Evaluates to 0x9800000C; the one-byte input of 0 passed below switches the
                // behaviour off.
                uint sioUDPConnReset = IOC_IN | IOC_VENDOR | 12;

                p_socket.IOControl((int)sioUDPConnReset,
                    new byte[] { Convert.ToByte(false) },
                    null);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Returns the existing instance if set; otherwise constructs one, which opens, binds and
        /// starts receiving on both sockets.
        /// </summary>
        static internal CSNMPProxy StartProxy()
        {
            if (m_instance == null)
            {
                System.Threading.Mutex mut = new System.Threading.Mutex();

                mut.WaitOne();
                if (m_instance == null)
                {
                    m_instance = new CSNMPProxy();
                }
                mut.Close();
            }

            return m_instance;
        }

        private void ProxySocket_EndReceive(IAsyncResult ar)
        {
            Socket sock = (Socket)ar.AsyncState;
            byte[] buffer = m_bufferProxy;
            try
            {
                // Records the sender in m_NMSEndPoint so the next reply goes back to the most
                // recent requester.
                int ret = sock.EndReceiveFrom(ar, ref m_NMSEndPoint);
                // Only the ret bytes actually received are forwarded.
                m_targetSocket.BeginSendTo(buffer, 0, ret, SocketFlags.None, m_RemoteEndPoint, new AsyncCallback(EndSend), null);
            }
            catch (SocketException exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            finally
            {
                // Dispose sets the socket to null and a restart replaces it; either stops this
                // socket's receive loop here.
                if (sock == m_proxySocket)
                {
                    try
                    {
                        sock.BeginReceiveFrom(buffer, 0, buffer.Length, SocketFlags.None, ref m_NMSEndPoint, new AsyncCallback(ProxySocket_EndReceive), sock);
                    }
                    catch (Exception exc)
                    {
                        ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    }
                }
            }
        }

        private static void EndSend(IAsyncResult p_result)
        {
        }

        private static void Target_EndReceive(IAsyncResult ar)
        {
            Socket sock = (Socket)ar.AsyncState;
            byte[] buffer = m_bufferTarget;
            try
            {
               
                int ret;
                // A fresh endpoint keeps m_RemoteEndPoint from being overwritten by whichever host
                // answers, which may differ from a broadcast target.
                EndPoint Tmp = new IPEndPoint(IPAddress.Any, 0);
                ret = sock.EndReceiveFrom(ar, ref Tmp);
                m_ActualRemoteEndPoint = Tmp;               
                // Replies go to the station that sent the last request; before any request, that
                // is whatever NMSEndPoint was set to.
                m_proxySocket.BeginSendTo(buffer, 0, ret, SocketFlags.None, m_NMSEndPoint, new AsyncCallback(EndSend), null);
            }
            catch (SocketException exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            finally
            {
                EndPoint Tmp = new IPEndPoint(IPAddress.Any, 0);
                // Same rule as the proxy loop: re-arming stops once this socket is no longer the
                // current one.
                if (sock == m_targetSocket)
                {
                    try
                    {
                        sock.BeginReceiveFrom(buffer, 0, buffer.Length, SocketFlags.None, ref Tmp, new AsyncCallback(Target_EndReceive), sock);
                    }
                    catch (Exception exc)
                    {
                        ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    }
                }
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Closing the sockets completes the pending receives; their callbacks then see a null
        /// field and stop looping.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (m_proxySocket != null)
                {
                    m_proxySocket.Close();
                    m_proxySocket = null;
                }

                if (m_targetSocket != null)
                {
                    m_targetSocket.Close();
                    m_targetSocket = null;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Clearing m_instance lets a later StartProxy create new sockets on new ports.
        /// </summary>
        static internal void DisposeProxy()
        {
            if (m_instance != null)
            {
                m_instance.Dispose();
                m_instance = null;
                
            }
        }




        #endregion
    }
}
