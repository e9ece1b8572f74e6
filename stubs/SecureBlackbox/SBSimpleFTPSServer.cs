// Stand-in for SecureBlackbox's SBSimpleFTPSServer, SBFTPSServer and SBDiskFSAdapter: an FTP
// server with explicit (AUTH TLS) or implicit TLS that serves a folder of the disk, handed on to
// FubarDev.FtpServer. Each connection is a TElSimpleFTPSServerSessionThread; the events that 003
// handles are raised from FubarDev's hooks: OnBeforeNewConnection/OnNewConnection when a client
// connects, OnAuthAttempt at PASS (the handler decides and sets the session's root folder),
// OnCommandReceived before each command, OnTransferCompleted after STOR/RETR/APPE/STOU,
// OnCloseConnection when the session ends. OnCommandProcessed and OnTransferProgress are kept
// but never raised (FubarDev does not show reply codes or progress to its hooks); the speed
// limits are kept, not applied.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Claims;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using FubarDev.FtpServer;
using FubarDev.FtpServer.AccountManagement;
using FubarDev.FtpServer.Authentication;
using FubarDev.FtpServer.Commands;
using FubarDev.FtpServer.Features;
using FubarDev.FtpServer.FileSystem;
using FubarDev.FtpServer.FileSystem.DotNet;
using Microsoft.Extensions.DependencyInjection;
using SBCustomCertStorage;
using SBDiskFSAdapter;
using SBFTPSServer;
using SBSocket;

namespace SBDiskFSAdapter
{
    /// <summary>Serves the files of the local disk (under the session's root folder).</summary>
    public class TElDiskFileSystemAdapter { }
}

namespace SBFTPSServer
{
    /// <summary>The protocol side of a session.</summary>
    public class TElFTPSServer
    {
        /// <summary>Bits of what the session may do without TLS: 1 = log in over a plain control
        /// channel (USER/PASS before AUTH TLS), 8 = drop TLS again (CCC), 16 = a plain data channel.</summary>
        public int SecurityOptions { get; set; } = 63;
    }
}

namespace SBSimpleFTPSServer
{
    public delegate void TSBSessionEvent(object Sender, TElSimpleFTPSServerSessionThread Session);
    public delegate void TSBBeforeConnectionEvent(object Sender, string RemoteAddress, int RemotePort, ref bool Reject);
    public delegate void TSBAuthAttemptEvent(object Sender, string Username, string Password, ref bool Allow);
    public delegate void TSBCommandReceivedEvent(object Sender, string Command, string Parameters, ref bool Ignore);
    public delegate void TSBCommandProcessedEvent(object Sender, string Command, int ReplyCode);
    public delegate void TSBTransferCompletedEvent(object Sender);
    public delegate void TSBTransferProgressEvent(object Sender, long Progress, long Total, ref bool Abort);

    /// <summary>One client's session.</summary>
    public class TElSimpleFTPSServerSessionThread
    {
        internal TElSimpleFTPSServerSessionThread(IPEndPoint remote)
        {
            Socket = new TElSocket { RemoteAddress = remote == null ? string.Empty : remote.Address.ToString(), Port = remote == null ? 0 : remote.Port };
        }

        public TElFTPSServer FTPSServer { get; } = new TElFTPSServer();
        public TElSocket Socket { get; }
        public int IncomingSpeedLimit { get; set; }
        public int OutgoingSpeedLimit { get; set; }
        /// <summary>The folder this session sees as "/"; empty for the server's RootDirectory.</summary>
        public string RootDirectory { get; set; } = string.Empty;
        internal bool Rejected { get; set; }
    }

    public class TElSimpleFTPSServer : IDisposable
    {
        internal const string RootClaim = "sb:root";

        private ServiceProvider _services;
        private IFtpServerHost _host;

        public event TSBTransferProgressEvent OnTransferProgress;
        public event TSBTransferCompletedEvent OnTransferCompleted;
        public event TSBCommandProcessedEvent OnCommandProcessed;
        public event TSBSessionEvent OnNewConnection;
        public event TSBCommandReceivedEvent OnCommandReceived;
        public event TSBAuthAttemptEvent OnAuthAttempt;
        public event TSBBeforeConnectionEvent OnBeforeNewConnection;
        public event TSBSessionEvent OnCloseConnection;

        public bool AllowAnonymous { get; set; }
        /// <summary>Holds the server certificate with its private key; needed for TLS.</summary>
        public TElCustomCertStorage CertStorage { get; set; }
        public TElDiskFileSystemAdapter FileSystemAdapter { get; set; }
        /// <summary>The address to listen on; empty for all.</summary>
        public string Host { get; set; }
        public bool ImplicitSSL { get; set; }
        public int IncomingSpeedLimit { get; set; }
        public int OutgoingSpeedLimit { get; set; }
        /// <summary>The address announced in PASV replies; empty for the connection's own.</summary>
        public string PassiveModeHost { get; set; }
        public int Port { get; set; } = 21;
        /// <summary>The folder served when a session sets none; empty for the current folder.</summary>
        public string RootDirectory { get; set; }
        /// <summary>Idle time in milliseconds after which a session is closed; 0 for none.</summary>
        public int SessionTimeout { get; set; }
        public object Tag { get; set; }
        public bool UseUTF8 { get; set; }
        public bool Active { get; private set; }

        /// <summary>Starts listening; throws when the address or port cannot be taken.</summary>
        public void Start()
        {
            if (Active) return;
            X509Certificate2 certificate = CertStorage == null ? null : CertStorage.Certificates.FirstOrDefault(c => c != null && c.HasPrivateKey);
            if (ImplicitSSL && certificate == null)
                throw new InvalidOperationException("Implicit TLS needs a certificate with its private key");

            var services = new ServiceCollection();
            services.AddSingleton(this);
            services.Configure<FtpServerOptions>(o => { o.ServerAddress = string.IsNullOrEmpty(Host) ? null : Host; o.Port = Port; });
            services.Configure<FtpConnectionOptions>(o =>
            {
                o.DefaultEncoding = UseUTF8 ? new UTF8Encoding(false) : Encoding.ASCII;
                if (SessionTimeout > 0) o.InactivityTimeout = TimeSpan.FromMilliseconds(SessionTimeout);
            });
            services.Configure<AuthTlsOptions>(o => { o.ServerCertificate = certificate; o.ImplicitFtps = ImplicitSSL; });
            if (!string.IsNullOrEmpty(PassiveModeHost))
                services.Configure<SimplePasvOptions>(o => o.PublicAddress = IPAddress.Parse(PassiveModeHost));
            services.AddFtpServer(builder => { });
            services.AddSingleton<ISslStreamWrapperFactory, CancelSafeSslStreamFactory>();
            services.AddScoped<IMembershipProvider, AuthAttemptMembership>();
            services.AddSingleton<IFileSystemClassFactory, SessionFileSystem>();
            services.AddSingleton<IFtpCommandMiddleware, SessionCommandMiddleware>();

            _services = services.BuildServiceProvider();
            var server = _services.GetRequiredService<IFtpServer>();
            server.ConfigureConnection += ConfigureConnection;
            using (var listening = new ManualResetEventSlim())
            {
                server.ListenerStarted += (s, e) => { Port = e.Port; listening.Set(); };
                _host = _services.GetRequiredService<IFtpServerHost>();
                _host.StartAsync(CancellationToken.None).GetAwaiter().GetResult();
                if (!listening.Wait(TimeSpan.FromSeconds(10)))
                {
                    Stop();
                    throw new InvalidOperationException("Cannot listen on " + (Host ?? "*") + ":" + Port);
                }
            }
            Active = true;
        }

        public void Stop()
        {
            Active = false;
            if (_host != null)
            {
                try { _host.StopAsync(CancellationToken.None).GetAwaiter().GetResult(); }
                catch (OperationCanceledException) { }
                _host = null;
            }
            if (_services != null)
            {
                _services.Dispose();
                _services = null;
            }
        }

        public void Dispose()
        {
            Stop();
        }

        private void ConfigureConnection(object sender, ConnectionEventArgs e)
        {
            IConnectionFeature connection = e.Connection.Features.Get<IConnectionFeature>();
            var session = new TElSimpleFTPSServerSessionThread(connection == null ? null : connection.RemoteEndPoint);
            e.Connection.Features.Set(session);
            bool reject = false;
            if (OnBeforeNewConnection != null)
                OnBeforeNewConnection(this, session.Socket.RemoteAddress, session.Socket.Port, ref reject);
            session.Rejected = reject;
            if (reject) return;
            if (OnNewConnection != null)
                OnNewConnection(this, session);
            e.Connection.Closed += (s, a) => { if (OnCloseConnection != null) OnCloseConnection(this, session); };
        }

        internal bool Authenticate(TElSimpleFTPSServerSessionThread session, string username, string password)
        {
            bool allow = false;
            if (OnAuthAttempt != null)
                OnAuthAttempt(session, username, password, ref allow);
            return allow;
        }

        internal bool CommandReceived(TElSimpleFTPSServerSessionThread session, string command, string parameters)
        {
            bool ignore = false;
            if (OnCommandReceived != null)
                OnCommandReceived(session, command, parameters, ref ignore);
            return ignore;
        }

        internal void TransferCompleted(TElSimpleFTPSServerSessionThread session)
        {
            if (OnTransferCompleted != null)
                OnTransferCompleted(session);
        }

        /// <summary>PASS: asks OnAuthAttempt; the session's root folder goes into the user's claims.</summary>
        private sealed class AuthAttemptMembership : IMembershipProvider
        {
            private readonly TElSimpleFTPSServer _server;
            private readonly IFtpConnectionAccessor _connection;

            public AuthAttemptMembership(TElSimpleFTPSServer server, IFtpConnectionAccessor connection)
            {
                _server = server;
                _connection = connection;
            }

            public Task<MemberValidationResult> ValidateUserAsync(string username, string password)
            {
                var session = _connection.FtpConnection.Features.Get<TElSimpleFTPSServerSessionThread>();
                if (session == null || session.Rejected || !_server.Authenticate(session, username, password))
                    return Task.FromResult(new MemberValidationResult(MemberValidationStatus.InvalidLogin));
                string root = string.IsNullOrEmpty(session.RootDirectory) ? string.Empty : session.RootDirectory;
                var identity = new ClaimsIdentity(new[] { new Claim(ClaimTypes.Name, username), new Claim(RootClaim, root) }, "sb");
                bool anonymous = string.Equals(username, "anonymous", StringComparison.OrdinalIgnoreCase);
                return Task.FromResult(new MemberValidationResult(anonymous ? MemberValidationStatus.Anonymous : MemberValidationStatus.AuthenticatedUser,
                                                                  new ClaimsPrincipal(identity)));
            }
        }

        /// <summary>The disk under the session's root folder (absolute, or under the server's
        /// RootDirectory, which is the current folder when empty).</summary>
        private sealed class SessionFileSystem : IFileSystemClassFactory
        {
            private readonly TElSimpleFTPSServer _server;

            public SessionFileSystem(TElSimpleFTPSServer server)
            {
                _server = server;
            }

            public Task<IUnixFileSystem> Create(IAccountInformation account)
            {
                Claim root = account.FtpUser == null ? null : account.FtpUser.FindFirst(RootClaim);
                string serverRoot = string.IsNullOrEmpty(_server.RootDirectory) ? Environment.CurrentDirectory : _server.RootDirectory;
                string path = root == null || root.Value.Length == 0 ? serverRoot : System.IO.Path.Combine(serverRoot, root.Value);
                return Task.FromResult<IUnixFileSystem>(new DotNetFileSystem(path, false));
            }
        }

        /// <summary>The control connection's TLS stream. At a session's close (QUIT) FubarDev stops the
        /// receiver and the transmitter at once, cancelling the receiver's pending read; Mono's SslStream
        /// keeps the exception of a failed operation and throws it at every later one, so the 221 reply
        /// still on its way through the transmitter was dropped now and then, and the client waited for
        /// its socket time-out. Here a cancel ends only the caller's wait, not the stream's read.</summary>
        private sealed class CancelSafeSslStreamFactory : DefaultSslStreamWrapperFactory
        {
            protected override SslStream CreateSslStream(System.IO.Stream unencryptedStream, bool keepOpen)
            {
                return new CancelSafeSslStream(unencryptedStream, keepOpen);
            }
        }

        private sealed class CancelSafeSslStream : SslStream
        {
            public CancelSafeSslStream(System.IO.Stream innerStream, bool leaveInnerStreamOpen)
                : base(innerStream, leaveInnerStreamOpen)
            {
            }

            public override Task<int> ReadAsync(byte[] buffer, int offset, int count, CancellationToken cancellationToken)
            {
                Task<int> read = base.ReadAsync(buffer, offset, count, CancellationToken.None);
                if (!cancellationToken.CanBeCanceled)
                    return read;
                var cancelled = new TaskCompletionSource<int>();
                CancellationTokenRegistration registration = cancellationToken.Register(() => cancelled.TrySetCanceled());
                read.ContinueWith(t => registration.Dispose());
                return Task.WhenAny(read, cancelled.Task).Unwrap();
            }
        }

        /// <summary>Raises OnCommandReceived (and OnTransferCompleted) around each command, refuses
        /// rejected sessions and, when SecurityOptions forbids it, a login without TLS.</summary>
        private sealed class SessionCommandMiddleware : IFtpCommandMiddleware
        {
            private static readonly HashSet<string> Transfers = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "STOR", "RETR", "APPE", "STOU" };
            private readonly TElSimpleFTPSServer _server;

            public SessionCommandMiddleware(TElSimpleFTPSServer server)
            {
                _server = server;
            }

            public async Task InvokeAsync(FtpExecutionContext context, FtpCommandExecutionDelegate next)
            {
                var session = context.Connection.Features.Get<TElSimpleFTPSServerSessionThread>();
                string name = context.Command.Name;
                if (session != null && session.Rejected)
                {
                    await context.Connection.WriteAsync(new FtpResponse(421, "Connection refused"), context.CommandAborted);
                    return;
                }
                if (session != null && (session.FTPSServer.SecurityOptions & 1) == 0 && !context.Connection.IsSecure
                    && (name.Equals("USER", StringComparison.OrdinalIgnoreCase) || name.Equals("PASS", StringComparison.OrdinalIgnoreCase)))
                {
                    await context.Connection.WriteAsync(new FtpResponse(534, "TLS is required before login"), context.CommandAborted);
                    return;
                }
                if (session != null && _server.CommandReceived(session, name, context.Command.Argument))
                {
                    await context.Connection.WriteAsync(new FtpResponse(502, "Command ignored"), context.CommandAborted);
                    return;
                }
                await next(context);
                if (session != null && Transfers.Contains(name))
                    _server.TransferCompleted(session);
            }
        }
    }
}
