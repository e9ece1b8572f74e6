// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): the manager side - Manager (listening for traps and
// notifications, running slave threads, raising Message/Error), ManagerSlave (a UDP socket that sends
// requests and receives responses), the endpoint and event types the callers use.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Dart.Snmp
{
    /// <summary>A UDP endpoint; usable wherever a System.Net.IPEndPoint is.</summary>
    public class IPEndPoint : System.Net.IPEndPoint
    {
        /// <summary>Any address of the family, port 0 (set Port to choose one).</summary>
        public IPEndPoint(AddressFamily addressFamily)
            : base(addressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0)
        {
        }

        public IPEndPoint(IPAddress address, int port) : base(address, port)
        {
        }

        /// <summary>A host name or address of the given family.</summary>
        public IPEndPoint(string host, AddressFamily addressFamily, int port) : base(Resolve(host, addressFamily), port)
        {
        }

        private static IPAddress Resolve(string host, AddressFamily addressFamily)
        {
            IPAddress address;
            if (IPAddress.TryParse(host, out address)) return address;
            foreach (var candidate in Dns.GetHostAddresses(host))
            {
                if (candidate.AddressFamily == addressFamily) return candidate;
            }
            throw new SocketException((int)SocketError.HostNotFound);
        }
    }

    public delegate void SlaveThreadStart(ManagerSlave slave, object state);

    public delegate void ManagerMessageReceived(Manager manager, MessageBase message, object state);

    public class MessageEventArgs : EventArgs
    {
        public MessageEventArgs(MessageBase[] messages, string info, object state)
        {
            Messages = messages ?? new MessageBase[0];
            Info = info;
            State = state;
        }

        public MessageBase[] Messages { get; private set; }

        /// <summary>The text given to Marshal.</summary>
        public string Info { get; private set; }

        public object State { get; private set; }
    }

    public class ErrorEventArgs : EventArgs
    {
        private readonly Exception _exception;

        public ErrorEventArgs(Exception exception)
        {
            _exception = exception;
        }

        public Exception GetException()
        {
            return _exception;
        }
    }

    /// <summary>A received datagram that is no SNMP message this library reads.</summary>
    public class DecodingException : Exception
    {
        public DecodingException(string message, System.Net.IPEndPoint origin, byte[] encodedMessage, Exception inner)
            : base(message, inner)
        {
            Origin = origin;
            EncodedMessage = encodedMessage;
        }

        public System.Net.IPEndPoint Origin { get; private set; }

        public byte[] EncodedMessage { get; private set; }
    }

    /// <summary>
    /// An SNMP manager. Start(SlaveThreadStart...) runs a callback on its own thread with a ManagerSlave;
    /// Start(ManagerMessageReceived...) listens on a port for traps and notifications. Marshal raises the
    /// Message and Error events on the calling thread.
    /// </summary>
    public class Manager : IDisposable
    {
        private readonly List<Socket> _listeners = new List<Socket>();
        private readonly Dictionary<string, DiscoveredEngine> _engines = new Dictionary<string, DiscoveredEngine>();

        public Manager()
        {
            Mib = new MibNodes();
            AuthoritativeEngine = new Engine();
        }

        public event EventHandler<MessageEventArgs> Message;

        public event EventHandler<ErrorEventArgs> Error;

        public MibNodes Mib { get; private set; }

        /// <summary>This manager's engine: its users decode v3 traps and informs sent to it.</summary>
        public Engine AuthoritativeEngine { get; private set; }

        /// <summary>Runs <paramref name="start"/> on a new thread with a slave whose socket binds to
        /// <paramref name="localEndPoint"/> when it is first used; the socket closes when the callback returns.</summary>
        public void Start(SlaveThreadStart start, System.Net.IPEndPoint localEndPoint, object state)
        {
            var slave = new ManagerSlave(this, localEndPoint, false);
            var thread = new Thread(() =>
            {
                try
                {
                    start(slave, state);
                }
                catch (Exception e)
                {
                    Marshal(e);
                }
                finally
                {
                    slave.Socket.Close();
                }
            });
            thread.IsBackground = true;
            thread.Start();
        }

        public void Start(ManagerMessageReceived received, System.Net.IPEndPoint localEndPoint)
        {
            Start(received, localEndPoint, false, null);
        }

        /// <summary>Listens on <paramref name="localEndPoint"/>; each message received goes to
        /// <paramref name="received"/> (or, when null, to the Message event). Informs are acknowledged.
        /// <paramref name="reuseAddress"/> lets other sockets share the port.</summary>
        public void Start(ManagerMessageReceived received, System.Net.IPEndPoint localEndPoint, bool reuseAddress, object state)
        {
            var socket = new Socket(localEndPoint.AddressFamily, SocketType.Dgram, ProtocolType.Udp);
            if (localEndPoint.AddressFamily == AddressFamily.InterNetworkV6)
            {
                socket.SetSocketOption(SocketOptionLevel.IPv6, SocketOptionName.IPv6Only, true);
            }
            if (reuseAddress) socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            socket.Bind(localEndPoint);
            lock (_listeners) _listeners.Add(socket);
            var thread = new Thread(() => Listen(socket, received, state));
            thread.IsBackground = true;
            thread.Start();
        }

        private void Listen(Socket socket, ManagerMessageReceived received, object state)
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
                    lock (_listeners) if (!_listeners.Contains(socket)) return;
                    if (e.SocketErrorCode == SocketError.ConnectionReset) continue;
                    Marshal(e);
                    continue;
                }
                var origin = (System.Net.IPEndPoint)from;
                MessageBase message;
                try
                {
                    message = Codec.Decode(buffer, length, (user, engineId) => FindUser(user), null);
                    message.Origin = origin;
                }
                catch (Exception e)
                {
                    var data = new byte[length];
                    Buffer.BlockCopy(buffer, 0, data, 0, length);
                    Marshal(new DecodingException("Message from " + origin + " could not be decoded: " + e.Message, origin, data, e));
                    continue;
                }
                try
                {
                    var notification = message as NotificationMessage;
                    if (notification != null && notification.IsInform) Acknowledge(socket, notification);
                    if (received != null) received(this, message, state);
                    else Marshal(new[] { message }, null, state);
                }
                catch (Exception e)
                {
                    Marshal(e);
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

        private void Acknowledge(Socket socket, NotificationMessage inform)
        {
            var response = new ResponseMessage { Id = inform.Id, Version = inform.Version, Community = inform.Community, Security = inform.Security, MessageId = inform.MessageId };
            response.Variables.AddRange(inform.Variables);
            var data = inform.Version == SnmpVersion.Three
                ? Codec.EncodeV3(response, new EngineState { Id = AuthoritativeEngine.Id, Boots = AuthoritativeEngine.Boots, Time = AuthoritativeEngine.Time }, false)
                : Codec.EncodeCommunity(response);
            socket.SendTo(data, inform.Origin);
        }

        /// <summary>Raises the Message event with these messages, on the calling thread.</summary>
        public void Marshal(MessageBase[] messages, string info, object state)
        {
            var handler = Message;
            if (handler != null) handler(this, new MessageEventArgs(messages, info, state));
        }

        /// <summary>Raises the Error event, on the calling thread.</summary>
        public void Marshal(Exception exception)
        {
            var handler = Error;
            if (handler != null) handler(this, new ErrorEventArgs(exception));
        }

        /// <summary>Stops listening (the ports are free again).</summary>
        public void Close()
        {
            lock (_listeners)
            {
                foreach (var socket in _listeners) socket.Close();
                _listeners.Clear();
            }
        }

        public void Dispose()
        {
            Close();
        }

        // ---- v3: the engines of the agents this manager talks to ----

        private class DiscoveredEngine
        {
            public byte[] Id;
            public int Boots;
            public int Time;
            public Stopwatch Since;
        }

        internal byte[] Encode(MessageBase message, System.Net.IPEndPoint remote)
        {
            if (message.Version != SnmpVersion.Three) return Codec.EncodeCommunity(message);
            var security = message.Security ?? new Security();
            message.MessageId = message.Id;
            EngineState engine;
            if (security.EngineId != null && security.EngineId.Length > 0)
            {
                engine = new EngineState { Id = security.EngineId, Boots = security.EngineBoots, Time = security.EngineTime };
            }
            else
            {
                engine = Discover(remote);
            }
            return Codec.EncodeV3(message, engine, true);
        }

        /// <summary>The agent's engine id, boots and time: known, or asked for with an empty request
        /// (RFC 3414 4) from a socket of its own.</summary>
        private EngineState Discover(System.Net.IPEndPoint remote)
        {
            var key = remote.ToString();
            lock (_engines)
            {
                DiscoveredEngine known;
                if (_engines.TryGetValue(key, out known))
                {
                    return new EngineState { Id = known.Id, Boots = known.Boots, Time = known.Time + (int)(known.Since.ElapsedMilliseconds / 1000) };
                }
            }
            using (var socket = new Socket(remote.AddressFamily, SocketType.Dgram, ProtocolType.Udp))
            {
                if (remote.AddressFamily == AddressFamily.InterNetwork) socket.EnableBroadcast = true;
                socket.Bind(new System.Net.IPEndPoint(remote.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0));
                var probe = new GetMessage { Version = SnmpVersion.Three, Id = Environment.TickCount & 0x7FFFFFFF };
                var data = Codec.EncodeV3(probe, new EngineState { Id = new byte[0] }, true);
                var buffer = new byte[65536];
                for (var attempt = 0; attempt < 3; attempt++)
                {
                    socket.SendTo(data, remote);
                    var deadline = Stopwatch.StartNew();
                    while (deadline.ElapsedMilliseconds < 1500)
                    {
                        if (!socket.Poll((int)(1500 - deadline.ElapsedMilliseconds) * 1000, SelectMode.SelectRead)) break;
                        EndPoint from = new System.Net.IPEndPoint(remote.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0);
                        int length;
                        try
                        {
                            length = socket.ReceiveFrom(buffer, ref from);
                        }
                        catch (SocketException)
                        {
                            continue;
                        }
                        MessageBase reply;
                        try
                        {
                            reply = Codec.Decode(buffer, length, null, null);
                        }
                        catch (Exception)
                        {
                            continue;
                        }
                        if (reply.Version != SnmpVersion.Three || reply.MessageId != probe.Id || reply.Security.EngineId.Length == 0) continue;
                        Learn(remote, reply.Security);
                        return new EngineState { Id = reply.Security.EngineId, Boots = reply.Security.EngineBoots, Time = reply.Security.EngineTime };
                    }
                }
            }
            throw new SocketException((int)SocketError.TimedOut);
        }

        internal void Learn(System.Net.IPEndPoint remote, Security security)
        {
            lock (_engines)
            {
                _engines[remote.ToString()] = new DiscoveredEngine { Id = security.EngineId, Boots = security.EngineBoots, Time = security.EngineTime, Since = Stopwatch.StartNew() };
            }
        }

        internal void Forget(System.Net.IPEndPoint remote)
        {
            lock (_engines) _engines.Remove(remote.ToString());
        }
    }

    /// <summary>A manager's UDP socket: sends requests, receives responses.</summary>
    public class ManagerSlave
    {
        private readonly Manager _manager;
        private readonly System.Net.IPEndPoint _localEndPoint;
        private readonly object _bindLock = new object();
        private bool _bound;

        /// <summary>Binds a socket to <paramref name="localEndPoint"/> (port 0: any free one).</summary>
        public ManagerSlave(Manager manager, System.Net.IPEndPoint localEndPoint) : this(manager, localEndPoint, true)
        {
        }

        internal ManagerSlave(Manager manager, System.Net.IPEndPoint localEndPoint, bool bindNow)
        {
            _manager = manager;
            _localEndPoint = localEndPoint;
            Socket = new Socket(localEndPoint.AddressFamily, SocketType.Dgram, ProtocolType.Udp);
            if (localEndPoint.AddressFamily == AddressFamily.InterNetwork) Socket.EnableBroadcast = true;
            if (bindNow) Bind();
        }

        public Socket Socket { get; private set; }

        private void Bind()
        {
            lock (_bindLock)
            {
                if (_bound) return;
                Socket.Bind(_localEndPoint);
                _bound = true;
            }
        }

        /// <summary>Sends a request (v3: with the engine of the agent, discovered when the security gives none).</summary>
        public void Send(MessageBase message, System.Net.IPEndPoint remote)
        {
            Bind();
            var data = _manager.Encode(message, remote);
            Socket.SendTo(data, remote);
        }

        /// <summary>Sends a request and waits for its response (the socket's receive timeout, else 5 s);
        /// throws a SocketException (TimedOut) when none comes.</summary>
        public ResponseMessage GetResponse(RequestMessage request, System.Net.IPEndPoint remote)
        {
            Send(request, remote);
            var timeout = Socket.ReceiveTimeout > 0 ? Socket.ReceiveTimeout : 5000;
            var clock = Stopwatch.StartNew();
            while (true)
            {
                var left = timeout - clock.ElapsedMilliseconds;
                if (left <= 0 || !Socket.Poll((int)left * 1000, SelectMode.SelectRead))
                {
                    throw new SocketException((int)SocketError.TimedOut);
                }
                var response = ReceiveOne(request.Security, remote);
                if (response != null && response.Id == request.Id) return response;
            }
        }

        /// <summary>Waits for the next response (the socket's receive timeout applies). For v3, the
        /// security of <paramref name="message"/> gives the user's passwords.</summary>
        public ResponseMessage Receive(MessageBase message)
        {
            Bind();
            while (true)
            {
                var response = ReceiveOne(message == null ? null : message.Security, null);
                if (response != null) return response;
            }
        }

        private ResponseMessage ReceiveOne(Security security, System.Net.IPEndPoint remote)
        {
            var buffer = new byte[65536];
            EndPoint from = new System.Net.IPEndPoint(Socket.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0);
            var length = Socket.ReceiveFrom(buffer, ref from);
            var origin = (System.Net.IPEndPoint)from;
            MessageBase message;
            try
            {
                message = Codec.Decode(buffer, length, (user, engineId) => security == null || !security.Authenticates
                    ? null
                    : new Passwords(security.AuthenticationPassword, security.AuthenticationProtocol, security.PrivacyPassword, security.PrivacyProtocol), null);
            }
            catch (Exception e)
            {
                var data = new byte[length];
                Buffer.BlockCopy(buffer, 0, data, 0, length);
                throw new DecodingException("Message from " + origin + " could not be decoded: " + e.Message, origin, data, e);
            }
            message.Origin = origin;
            if (message is ReportMessage)
            {
                var statistic = message.Variables.Count > 0 ? message.Variables[0].Id : string.Empty;
                if (statistic.StartsWith(OID.Usm.NotInTimeWindows)) _manager.Learn(remote ?? origin, message.Security);
                if (statistic.StartsWith(OID.Usm.UnknownEngineIds)) _manager.Forget(remote ?? origin);
                throw new InvalidOperationException("SNMPv3 report from " + origin + ": " + statistic + " (request " + message.MessageId + ").");
            }
            if (message.Version == SnmpVersion.Three && message.Security.EngineId.Length > 0) _manager.Learn(remote ?? origin, message.Security);
            return message as ResponseMessage;
        }
    }
}
