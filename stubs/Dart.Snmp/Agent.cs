// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): the agent side - a UDP socket that sends traps and
// notifications (020 forwards traps with it) and, given a callback, receives requests, answering v3
// discovery and security failures with reports itself.
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Dart.Snmp
{
    public delegate void AgentMessageReceived(Agent agent, RequestMessage request, object state);

    public class Agent : IDisposable
    {
        public Agent()
        {
            AuthoritativeEngine = new Engine();
        }

        /// <summary>This agent's engine: id, boots, time and the v3 users it accepts.</summary>
        public Engine AuthoritativeEngine { get; private set; }

        public Socket Socket { get; private set; }

        /// <summary>Binds to <paramref name="localEndPoint"/>; with a callback, every request received
        /// (Get, GetNext, Set) goes to it, its Origin telling where to send the response.</summary>
        public void Start(AgentMessageReceived received, System.Net.IPEndPoint localEndPoint, bool reuseAddress)
        {
            Socket = new Socket(localEndPoint.AddressFamily, SocketType.Dgram, ProtocolType.Udp);
            if (localEndPoint.AddressFamily == AddressFamily.InterNetwork) Socket.EnableBroadcast = true;
            if (localEndPoint.AddressFamily == AddressFamily.InterNetworkV6)
            {
                Socket.SetSocketOption(SocketOptionLevel.IPv6, SocketOptionName.IPv6Only, true);
            }
            if (reuseAddress) Socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            Socket.Bind(localEndPoint);
            if (received == null) return;
            var socket = Socket;
            var thread = new Thread(() => Listen(socket, received));
            thread.IsBackground = true;
            thread.Start();
        }

        private void Listen(Socket socket, AgentMessageReceived received)
        {
            var buffer = new byte[65536];
            while (true)
            {
                EndPoint from = new System.Net.IPEndPoint(socket.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0);
                int length;
                try
                {
                    length = socket.ReceiveFrom(buffer, ref from);
                }
                catch (ObjectDisposedException)
                {
                    return;
                }
                catch (SocketException e)
                {
                    if (e.SocketErrorCode == SocketError.ConnectionReset) continue;
                    if (socket != Socket) return;
                    continue;
                }
                var origin = (System.Net.IPEndPoint)from;
                try
                {
                    var message = Codec.Decode(buffer, length, (user, engineId) => FindUser(user), AuthoritativeEngine);
                    message.Origin = origin;
                    var request = message as RequestMessage;
                    if (request != null) received(this, request, null);
                }
                catch (UsmException failure)
                {
                    if (failure.Reportable)
                    {
                        try
                        {
                            socket.SendTo(Codec.Report(failure, AuthoritativeEngine), origin);
                        }
                        catch (SocketException)
                        {
                        }
                    }
                }
                catch (Exception)
                {
                    // Not a message this agent reads: dropped, as agents do.
                }
            }
        }

        private Passwords FindUser(string user)
        {
            Passwords passwords;
            lock (AuthoritativeEngine.Users)
            {
                return AuthoritativeEngine.Users.TryGetValue(user, out passwords) ? passwords : null;
            }
        }

        /// <summary>Sends a message (a response, trap or notification). v3 messages go out under this
        /// agent's engine with the message's security (a response takes the request's).</summary>
        public void Send(MessageBase message, System.Net.IPEndPoint remote)
        {
            byte[] data;
            if (message.Version == SnmpVersion.Three)
            {
                data = Codec.EncodeV3(message, new EngineState { Id = AuthoritativeEngine.Id, Boots = AuthoritativeEngine.Boots, Time = AuthoritativeEngine.Time }, false);
            }
            else
            {
                data = Codec.EncodeCommunity(message);
            }
            Socket.SendTo(data, remote);
        }

        public void Close()
        {
            var socket = Socket;
            if (socket != null) socket.Close();
        }

        public void Dispose()
        {
            Close();
        }
    }
}
