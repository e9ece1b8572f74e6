// Stand-in for Thrift.Transport of the old synchronous Apache Thrift C# library: TTransport,
// TSocket (client and accepted connection), TServerTransport, TServerSocket and
// TTransportException - the members that 007, 015, 020 and the generated contracts call.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace Thrift.Transport
{
    public abstract class TTransport : IDisposable
    {
        public abstract bool IsOpen { get; }
        public abstract void Open();
        public abstract void Close();
        public abstract int Read(byte[] buf, int off, int len);
        public abstract void Write(byte[] buf, int off, int len);
        public abstract void Flush();

        /// <summary>Reads exactly len bytes; the peer closing first is an EndOfFile error.</summary>
        public int ReadAll(byte[] buf, int off, int len)
        {
            var got = 0;
            while (got < len)
            {
                var n = Read(buf, off + got, len - got);
                if (n <= 0)
                    throw new TTransportException(TTransportException.ExceptionType.EndOfFile,
                        "Cannot read, Remote side has closed");
                got += n;
            }
            return got;
        }

        public void Dispose()
        {
            Close();
        }
    }

    /// <summary>
    /// A TCP connection. Writes are kept until Flush, which sends them in one piece. Open lets
    /// a failed connect's SocketException through, as the old library did (015 catches it).
    /// </summary>
    public class TSocket : TTransport
    {
        private readonly string _host;
        private readonly int _port;
        private TcpClient _client;
        private NetworkStream _stream;
        private readonly MemoryStream _writeBuffer = new MemoryStream();

        public TSocket(string host, int port)
        {
            _host = host;
            _port = port;
        }

        public TSocket(TcpClient client)
        {
            _client = client;
            _stream = client.GetStream();
        }

        public override bool IsOpen
        {
            get { return _client != null && _client.Connected; }
        }

        public override void Open()
        {
            if (IsOpen) throw new TTransportException(TTransportException.ExceptionType.AlreadyOpen, "Socket already connected");
            if (string.IsNullOrEmpty(_host)) throw new TTransportException(TTransportException.ExceptionType.NotOpen, "Cannot open null host");
            _client = new TcpClient();
            _client.Connect(_host, _port);
            _stream = _client.GetStream();
        }

        public override void Close()
        {
            if (_client != null)
            {
                _client.Close();
                _client = null;
            }
            _stream = null;
            _writeBuffer.SetLength(0);
        }

        public override int Read(byte[] buf, int off, int len)
        {
            return OpenStream().Read(buf, off, len);
        }

        public override void Write(byte[] buf, int off, int len)
        {
            _writeBuffer.Write(buf, off, len);
        }

        public override void Flush()
        {
            var stream = OpenStream();
            if (_writeBuffer.Length > 0) stream.Write(_writeBuffer.GetBuffer(), 0, (int)_writeBuffer.Length);
            _writeBuffer.SetLength(0);
            stream.Flush();
        }

        private NetworkStream OpenStream()
        {
            if (_stream == null) throw new TTransportException(TTransportException.ExceptionType.NotOpen, "Socket is not open");
            return _stream;
        }
    }

    public abstract class TServerTransport
    {
        public abstract void Listen();
        public abstract void Close();
        public abstract TTransport Accept();
    }

    /// <summary>
    /// Listens on a TCP port and hands out accepted connections; clientTimeout (ms) becomes their
    /// send/receive timeout, so an idle client is dropped after it.
    /// </summary>
    public class TServerSocket : TServerTransport
    {
        private readonly TcpListener _listener;
        private readonly int _clientTimeout;

        /// <summary>All addresses on the port, as the old library's TServerSocket(port) did.</summary>
        public TServerSocket(int port, int clientTimeout)
            : this(new TcpListener(IPAddress.Any, port), clientTimeout)
        {
        }

        public TServerSocket(TcpListener listener, int clientTimeout)
        {
            _listener = listener;
            _clientTimeout = clientTimeout;
        }

        public override void Listen()
        {
            try
            {
                _listener.Start();
            }
            catch (SocketException ex)
            {
                throw new TTransportException(TTransportException.ExceptionType.NotOpen, "Could not listen: " + ex.Message);
            }
        }

        public override TTransport Accept()
        {
            try
            {
                var client = _listener.AcceptTcpClient();
                client.ReceiveTimeout = _clientTimeout;
                client.SendTimeout = _clientTimeout;
                return new TSocket(client);
            }
            catch (Exception ex)
            {
                throw new TTransportException(TTransportException.ExceptionType.Interrupted, ex.Message);
            }
        }

        public override void Close()
        {
            _listener.Stop();
        }
    }

    public class TTransportException : TException
    {
        public enum ExceptionType
        {
            Unknown, NotOpen, AlreadyOpen, TimedOut, EndOfFile, Interrupted
        }

        public TTransportException(ExceptionType type, string message) : base(message)
        {
            Type = type;
        }

        public ExceptionType Type { get; private set; }
    }
}
