// Stand-in for SecureBlackbox's SBSimpleFTPS (TElSimpleFTPSClient, TElFTPProxySettings,
// TElFTPFileInfo): an FTP/FTPS client session, handed on to FluentFTP. The settings that 003 sets
// and that FluentFTP has (address, port, credentials, explicit/implicit TLS and its versions,
// data-channel encryption, active/passive mode, time-outs, transfer type) are passed on; the others
// (proxies, SOCKS, web tunnels, speed limits, MODE Z, concurrent transfers) are kept only.
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Security.Authentication;
using FluentFTP;
using SBCustomCertStorage;
using SBSocket;
using SBSSLCommon;
using SBTypes;
using SBX509;

namespace SBSimpleFTPS
{
    public class TElFTPProxySettings
    {
        public string Host { get; set; }
        public string Password { get; set; }
        public int Port { get; set; }
        public int ProxyType { get; set; }
        public string Username { get; set; }
    }

    /// <summary>One entry of a directory listing.</summary>
    public class TElFTPFileInfo
    {
        public string Name { get; set; }
        public string Path { get; set; }
        public long Size { get; set; }
        public DateTime ModifiedTime { get; set; }
        public bool IsDirectory { get; set; }
    }

    public class TElSimpleFTPSClient : IDisposable
    {
        // Bits of Versions.
        private const int sbSSL2 = 1, sbSSL3 = 2, sbTLS1 = 4, sbTLS11 = 8, sbTLS12 = 16;

        private FtpClient _ftp;

        public event TSBErrorEvent OnSSLError;
        public event TSBCertificateValidateEvent OnCertificateValidate;

        public string AccountInfo { get; set; }
        public string Address { get; set; }
        public bool AdjustPasvAddress { get; set; }
        public int AuthCmd { get; set; }
        public TElCustomCertStorage CertStorage { get; set; }
        public TElCustomCertStorage ClientCertStorage { get; set; }
        public TElClientSocketBinding CommandSocketBinding { get; set; }
        public int ConcurrentConnections { get; set; }
        public TElClientSocketBinding DataSocketBinding { get; set; }
        public bool EncryptDataChannel { get; set; }
        public int FTPBufferSize { get; set; }
        public int IncomingSpeedLimit { get; set; }
        public int ListenTimeout { get; set; }
        public byte[] LocalNewLineConvention { get; set; }
        public long MinSizeForConcurrentDownload { get; set; }
        public bool ModeZ { get; set; }
        public int ModeZLevel { get; set; }
        public int Options { get; set; }
        public int OutgoingSpeedLimit { get; set; }
        public bool PassiveMode { get; set; }
        public string Password { get; set; }
        public int Port { get; set; }
        public TElFTPProxySettings ProxySettings { get; set; }
        public int SocketTimeout { get; set; }
        public int SocksAuthentication { get; set; }
        public string SocksPassword { get; set; }
        public int SocksPort { get; set; }
        public bool SocksResolveAddress { get; set; }
        public string SocksServer { get; set; }
        public bool SocksUseIPv6 { get; set; }
        public string SocksUserCode { get; set; }
        public int SocksVersion { get; set; }
        public TSBSSLMode SSLMode { get; set; }
        public object Tag { get; set; }
        public int TransferTimeout { get; set; }
        /// <summary>0 = ASCII, 1 = binary.</summary>
        public int TransferType { get; set; }
        public bool UseFEATCmd { get; set; }
        public bool UseIPv6 { get; set; }
        public bool UseProxySettingsForDataChannel { get; set; }
        public string Username { get; set; }
        public bool UseSIZECmd { get; set; }
        public bool UseSocks { get; set; }
        public bool UseSSL { get; set; }
        public bool UseSSLSessionResumption { get; set; }
        public bool UseWebTunneling { get; set; }
        /// <summary>Allowed SSL/TLS versions: 1 SSL2, 2 SSL3, 4 TLS 1.0, 8 TLS 1.1, 16 TLS 1.2.</summary>
        public int Versions { get; set; }
        public string WebTunnelAddress { get; set; }
        public int WebTunnelAuthentication { get; set; }
        public string WebTunnelPassword { get; set; }
        public int WebTunnelPort { get; set; }
        public string WebTunnelUserId { get; set; }

        public bool Active
        {
            get { return _ftp != null && _ftp.IsConnected; }
        }

        /// <summary>Connects to Address:Port, negotiates TLS as SSLMode asks (the server certificate
        /// goes through OnCertificateValidate) and logs in with Username/Password: FluentFTP does
        /// the login as part of its connect, so Login only checks that it was done.</summary>
        public void Open()
        {
            if (Active)
                throw new InvalidOperationException("Already connected");
            bool useTls = UseSSL && SSLMode != TSBSSLMode.slmSSLNone;
            var ftp = new FtpClient(Address, Port > 0 ? Port : (useTls && SSLMode == TSBSSLMode.slmSSLImplicit ? 990 : 21),
                                    new NetworkCredential(Username ?? "anonymous", Password ?? string.Empty, AccountInfo ?? string.Empty));
            ftp.EncryptionMode = !useTls ? FtpEncryptionMode.None
                : SSLMode == TSBSSLMode.slmSSLImplicit ? FtpEncryptionMode.Implicit : FtpEncryptionMode.Explicit;
            ftp.DataConnectionEncryption = useTls && EncryptDataChannel;
            ftp.SslProtocols = ToSslProtocols(Versions);
            ftp.DataConnectionType = PassiveMode ? FtpDataConnectionType.AutoPassive : FtpDataConnectionType.AutoActive;
            ftp.InternetProtocolVersions = UseIPv6 ? FtpIpVersion.ANY : FtpIpVersion.IPv4;
            if (SocketTimeout > 0)
                ftp.ConnectTimeout = ftp.ReadTimeout = ftp.DataConnectionConnectTimeout = SocketTimeout;
            if (TransferTimeout > 0)
                ftp.DataConnectionReadTimeout = TransferTimeout;
            ftp.UploadDataType = ftp.DownloadDataType = TransferType == 0 ? FtpDataType.ASCII : FtpDataType.Binary;
            ftp.ValidateCertificate += (control, e) => e.Accept = ValidateServerCertificate(e.Certificate);
            try
            {
                ftp.Connect();
            }
            catch (AuthenticationException ex)
            {
                // In this stub OnSSLError is raised only when the TLS handshake fails inside Open.
                // The error code it passes is the .NET exception's HResult, not a SecureBlackbox
                // error code.
                if (OnSSLError != null)
                    OnSSLError(this, ex.HResult, true, false);
                ftp.Dispose();
                throw;
            }
            catch
            {
                ftp.Dispose();
                throw;
            }
            _ftp = ftp;
        }

        public void Login()
        {
            if (!Active)
                throw new InvalidOperationException("Not connected");
        }

        public void Send(Stream source, string remotePath)
        {
            Check(Connected.Upload(source, remotePath, FtpRemoteExists.Overwrite, false, null), "upload", remotePath);
        }

        public void DownloadFile(string remotePath, string localPath, TSBFileTransferMode mode)
        {
            FtpLocalExists exists = mode == TSBFileTransferMode.ftmSkip ? FtpLocalExists.Skip
                : mode == TSBFileTransferMode.ftmAppendToEnd || mode == TSBFileTransferMode.ftmResume ? FtpLocalExists.Append
                : FtpLocalExists.Overwrite;
            Check(Connected.DownloadFile(localPath, remotePath, exists, FtpVerify.None, null), "download", remotePath);
        }

        public void MakeDir(string path)
        {
            Connected.CreateDirectory(path);
        }

        public bool DirectoryExists(string path)
        {
            return Connected.DirectoryExists(path);
        }

        public void Cwd(string path)
        {
            Connected.SetWorkingDirectory(path);
        }

        /// <summary>Adds a TElFTPFileInfo for each entry of path (the working directory when empty).</summary>
        public void GetFileList(string path, ArrayList list)
        {
            FtpListItem[] items = string.IsNullOrEmpty(path) ? Connected.GetListing() : Connected.GetListing(path);
            foreach (FtpListItem item in items)
                list.Add(new TElFTPFileInfo
                {
                    Name = item.Name,
                    Path = item.FullName,
                    Size = item.Size,
                    ModifiedTime = item.Modified,
                    IsDirectory = item.Type == FtpFileSystemObjectType.Directory
                });
        }

        public void Delete(string path)
        {
            Connected.DeleteFile(path);
        }

        /// <summary>Ends the session (QUIT); with silent, errors on the way are not thrown.</summary>
        public void Close(bool silent)
        {
            FtpClient ftp = _ftp;
            _ftp = null;
            if (ftp == null) return;
            try
            {
                ftp.Disconnect();
            }
            catch
            {
                if (!silent) throw;
            }
            finally
            {
                ftp.Dispose();
            }
        }

        public void Dispose()
        {
            Close(true);
        }

        private FtpClient Connected
        {
            get
            {
                if (!Active)
                    throw new InvalidOperationException("Not connected");
                return _ftp;
            }
        }

        private bool ValidateServerCertificate(System.Security.Cryptography.X509Certificates.X509Certificate certificate)
        {
            var cert = new TElX509Certificate(certificate);
            if (OnCertificateValidate == null)
                return CertStorage != null && CertStorage.Contains(cert.Certificate);
            bool validate = false;
            OnCertificateValidate(this, cert, ref validate);
            return validate;
        }

        private static void Check(FtpStatus status, string what, string path)
        {
            if (status == FtpStatus.Failed)
                throw new IOException("FTP " + what + " of " + path + " failed");
        }

        private static SslProtocols ToSslProtocols(int versions)
        {
            SslProtocols p = SslProtocols.None;
            if ((versions & sbSSL2) != 0) p |= SslProtocols.Ssl2;
            if ((versions & sbSSL3) != 0) p |= SslProtocols.Ssl3;
            if ((versions & sbTLS1) != 0) p |= SslProtocols.Tls;
            if ((versions & sbTLS11) != 0) p |= SslProtocols.Tls11;
            if ((versions & sbTLS12) != 0) p |= SslProtocols.Tls12;
            return p == SslProtocols.None ? SslProtocols.Tls12 : p;
        }
    }
}
