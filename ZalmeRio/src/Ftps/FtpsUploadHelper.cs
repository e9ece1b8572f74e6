/*
 * Wraps an SBSimpleFTPS client to connect to one server over explicit TLS and to upload, download,
 * look up and delete files and create or check directories there. The constructor runs Init to
 * build the client, the certificate storages and the validator with fixed settings. It then sets
 * the library license, registers CRL and OCSP retrieval and points the client at the Windows
 * certificate storage. Connect must succeed before Upload, DownloadFile, FileExists and
 * DeleteFile, each of which logs and returns false when the client is not active. The server
 * certificate is judged during the handshake by CertificateValidate. Most operations catch
 * exceptions, log them and return false instead of throwing.
 */
using System;
using System.IO;
using System.Linq;

using SBCertValidator;
using SBCustomCertStorage;
using SBSSLCommon;
using SBSimpleFTPS;
using SBSocket;
using SBTypes;
using SBUtils;
using SBWinCertStorage;
using SBX509;
using SBHTTPCRL;
using SBHTTPOCSPClient;
using LanmeraCommonCS = WmuxCommonCS; // the old name of 018's namespace


namespace ZalmeRio.Ftps
{
	/// <summary>
	/// One instance holds at most one session, because Connect refuses to run while the client is
	/// already active.
	/// </summary>
	public class FtpsUploadHelper : IDisposable
	{
		/// <summary>
		/// FileExists changes back to this directory after listing, so later relative paths resolve
		/// from the server root.
		/// </summary>
		private const string ROOT_DIRECTORY = "/";
		TElSimpleFTPSClient _client;
		TElX509CertificateValidator _certificateValidator;
		TElWinCertStorage _elWinCertStorage;
		TElMemoryCertStorage _elMemoryCertStorage;
		TElX509Certificate _cert;

		/// <summary>
		/// Init must run first because the later lines use the client and validator it creates. The
		/// Windows storage assigned last replaces the null CertStorage that Init sets.
		/// </summary>
		public FtpsUploadHelper()
		{
			Init();
			SBUtils.__Global.SetLicenseKey("<LICENSE_KEY>");
			// Registers HTTP retrievers for CRLs and OCSP so that revocation data can be fetched
			// while certificates are validated.
			SBHTTPCRL.__Global.RegisterHTTPCRLRetrieverFactory();
			SBHTTPOCSPClient.__Global.RegisterHTTPOCSPClientFactory();
			_certificateValidator.InitializeWinStorages();
			_client.CertStorage = _elWinCertStorage;
		}

		/// <summary>
		/// Sets the client, storage and certificate properties explicitly. Connect later sets the
		/// address, port and credentials, and it resets several TLS settings to the same values
		/// used here.
		/// </summary>
		private void Init()
		{
			this._client = new TElSimpleFTPSClient();
			this._cert = new TElX509Certificate();
			this._elWinCertStorage = new TElWinCertStorage();
			this._elMemoryCertStorage = new TElMemoryCertStorage();
			this._certificateValidator = new TElX509CertificateValidator();
			this._client.AccountInfo = "";
			this._client.Address = null;
			this._client.AdjustPasvAddress = true;
			this._client.AuthCmd = 0;
			this._client.CertStorage = null;
			this._client.ClientCertStorage = null;
			this._client.CommandSocketBinding = new TElClientSocketBinding()
			{
				LocalIntfAddress = null,
				Port = 0,
				PortRangeFrom = 0,
				PortRangeTo = 0
			};
			this._client.ConcurrentConnections = 1;
			this._client.DataSocketBinding = new TElClientSocketBinding()
			{
				LocalIntfAddress = null,
				Port = 0,
				PortRangeFrom = 0,
				PortRangeTo = 0
			};
			this._client.EncryptDataChannel = true;
			this._client.FTPBufferSize = 1024;
			this._client.IncomingSpeedLimit = 0;
			this._client.ListenTimeout = 60000;
			this._client.LocalNewLineConvention = new byte[2]
			{
				13,
				10
			};
			// 5242880 bytes is 5 × 1024 × 1024, that is 5 MiB.
			this._client.MinSizeForConcurrentDownload = 5242880;
			this._client.ModeZ = false;
			this._client.ModeZLevel = 8;
			this._client.Options = 0;
			this._client.OutgoingSpeedLimit = 0;
			// Active mode, so the client listens for the data connection, which ListenTimeout
			// above bounds.
			this._client.PassiveMode = false;
			this._client.Password = null;
			this._client.Port = 0;
			this._client.ProxySettings = new TElFTPProxySettings()
			{
				Host = null,
				Password = null,
				Port = 0,
				ProxyType = 0,
				Username = null
			};
			this._client.SocketTimeout = 60000;
			this._client.SocksAuthentication = 0;
			this._client.SocksPassword = "";
			this._client.SocksPort = 1080;
			this._client.SocksResolveAddress = false;
			this._client.SocksServer = null;
			this._client.SocksUseIPv6 = false;
			this._client.SocksUserCode = "";
			this._client.SocksVersion = 1;
			// Explicit mode starts in plain text on the control port and upgrades with an AUTH
			// command, which matches Connect's default port of 21.
			this._client.SSLMode = TSBSSLMode.slmSSLExplicit;
			this._client.Tag = null;
			this._client.TransferTimeout = 20000;
			this._client.TransferType = 1;
			this._client.UseFEATCmd = true;
			this._client.UseIPv6 = false;
			this._client.UseProxySettingsForDataChannel = false;
			this._client.Username = null;
			this._client.UseSIZECmd = true;
			this._client.UseSocks = false;
			this._client.UseSSL = true;
			this._client.UseSSLSessionResumption = false;
			this._client.UseWebTunneling = false;
			// 24 is the sum of the version flags 8 and 16 that Connect adds one at a time.
			this._client.Versions = 24;
			this._client.WebTunnelAddress = null;
			this._client.WebTunnelAuthentication = 0;
			this._client.WebTunnelPassword = null;
			this._client.WebTunnelPort = 3128;
			this._client.WebTunnelUserId = null;
			// Both handlers are attached once here, but Dispose detaches only OnSSLError.
			this._client.OnSSLError += ClientSSLError;
			this._client.OnCertificateValidate += CertificateValidate;
			this._elWinCertStorage.AccessType = TSBStorageAccessType.atCurrentUser;
			this._elWinCertStorage.CRL = null;
			this._elWinCertStorage.CryptoProvider = null;
			this._elWinCertStorage.CryptoProviderManager = null;
			this._elWinCertStorage.Options = 1;
			this._elWinCertStorage.Provider = TSBStorageProviderType.spOS;
			this._elWinCertStorage.ReadOnly = false;
			this._elWinCertStorage.StorageType = TSBStorageType.stSystem;
			this._elWinCertStorage.Tag = null;
			this._elWinCertStorage.TryCurrentUser = true;
			this._elMemoryCertStorage.CRL = null;
			this._elMemoryCertStorage.CryptoProviderManager = null;
			this._elMemoryCertStorage.Options = 1;
			this._elMemoryCertStorage.Tag = null;
			this._cert.BelongsTo = 0;
			this._cert.CAAvailable = false;
			this._cert.CertStorage = null;
			this._cert.CryptoProvider = null;
			this._cert.CryptoProviderManager = null;
			this._cert.ReportErrorOnPartialLoad = false;
			this._cert.SerialNumber = null;
			this._cert.StorageName = null;
			this._cert.StrictMode = false;
			this._cert.Tag = null;
			this._cert.UseUTF8 = false;
			this._cert.ValidFrom = new DateTime(0L);
			this._cert.ValidTo = new DateTime(0L);
			this._cert.Version = 3;
		}

		/// <summary>
		/// Accepts the server certificate only when the validator reports cvOk. Any exception
		/// during validation counts as a rejection and is logged.
		/// </summary>
		private void CertificateValidate(object Sender, TElX509Certificate X509Certificate, ref bool Validate)
		{
			try
			{
				// Starts as cvInvalid, so a result the validator leaves unset still leads to a
				// rejection.
				TSBCertificateValidity validity = TSBCertificateValidity.cvInvalid;
				int reason = 0;
				// The connected address is passed twice, as both the host name and the IP to match
				// against the certificate, and the check uses the current UTC time.
				_certificateValidator.ValidateForSSL(X509Certificate, _client.Address, _client.Address, TSBHostRole.hrServer, null, false, false, DateTime.UtcNow, ref validity, ref reason);
				Validate = validity == TSBCertificateValidity.cvOk;
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				Validate = false;
			}
		}

		/// <summary>
		/// Builds a one-line description of the error. For example, a fatal remote error 5 gives
		/// "Fatal Remote Error 5", and a non-fatal local error 5 gives "Local Error 5".
		/// </summary>
		private void ClientSSLError(object sender, int errorCode, bool fatal, bool remote)
		{
			string logMessage = fatal ? "Fatal " : "";
			logMessage = remote ? logMessage + "Remote " : logMessage + "Local ";
			logMessage = logMessage + "Error " + errorCode.ToString();
			LanmeraCommonCS.ErrorLogger.addToLog(logMessage, "FTPS client Client SSL Error", LanmeraCommonCS.LogLevel.LL_ERROR);
		}

		/// <summary>
		/// Opens the control connection and then logs in, returning true only if both steps
		/// succeed.
		/// </summary>
		public bool Connect(string ip, string userName, string password, int port = 21)
		{
			if (_client.Active)
			{
				LanmeraCommonCS.ErrorLogger.addToLog("ERROR: Already connected", string.Empty, LanmeraCommonCS.LogLevel.LL_ERROR);
				return false;
			}
			_client.Address = ip;
			_client.Port = port;
			_client.Username = userName;
			_client.Password = password;
			// Builds the version flags 8 + 16 = 24, the same value Init sets.
			_client.Versions = 0;
			_client.Versions += 8;
			_client.Versions += 16;
			_client.UseSSL = true;
			_client.EncryptDataChannel = true;
			_client.TransferType = 1;
			_client.AuthCmd = 0;
			_client.PassiveMode = false;
			_client.SSLMode = TSBSSLMode.slmSSLExplicit;
			_elMemoryCertStorage.Clear();
			try
			{
				_client.Open();
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
			try
			{
				_client.Login();
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				// A failed login can leave the opened connection active. Closing it here keeps a
				// later Connect from stopping at the "Already connected" check.
				if (_client.Active)
					_client.Close(true);
				return false;
			}
			return true;
		}

		/// <summary>
		/// source is a local path and destination is a remote path.
		/// </summary>
		public bool Upload(string source, string destination)
		{
			if (!_client.Active)
			{
				LanmeraCommonCS.ErrorLogger.addToLog("ERROR: FTP server not connected", string.Empty, LanmeraCommonCS.LogLevel.LL_ERROR);
				return false;
			}
			// The file is opened before the try, so a missing or locked local file throws to the
			// caller instead of returning false.
			FileStream s = new FileStream(source, FileMode.Open, FileAccess.Read);
			try
			{
				_client.Send(s, destination);
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
			finally
			{
				// Runs in finally, so the local file handle is released whether Send succeeds or
				// throws.
				s.Close();
			}
			return true;
		}

		/// <summary>
		/// source is remote and destination is local, and an existing local file is overwritten.
		/// </summary>
		public bool DownloadFile(string source, string destination)
		{
			if (!_client.Active)
			{
				LanmeraCommonCS.ErrorLogger.addToLog("ERROR: FTP server not connected", string.Empty, LanmeraCommonCS.LogLevel.LL_ERROR);
				return false;
			}
			try
			{
				_client.DownloadFile(source, destination, TSBFileTransferMode.ftmOverwrite);
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				// Deletes a destination left with no lines after a failed transfer, so an empty
				// file is not taken for a download. A file holding any data is kept.
				if (File.Exists(destination) && !File.ReadLines(destination).Any())
					File.Delete(destination);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Has no Active check of its own, and any exception from MakeDir is logged and turned into
		/// false.
		/// </summary>
		public bool CreateDirectory(string dir)
		{
			try
			{
				_client.MakeDir(dir);
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Also skips the Active check. A false result means either that the directory is absent or
		/// that the lookup threw, and callers cannot tell which.
		/// </summary>
		public bool DirectoryExits(string dir)
		{
			try
			{
				return _client.DirectoryExists(dir);
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
		}

		public bool FileExists(string fileName)
		{
			if (!_client.Active)
			{
				LanmeraCommonCS.ErrorLogger.addToLog("ERROR: FTP server not connected", string.Empty, LanmeraCommonCS.LogLevel.LL_ERROR);
				return false;
			}
			try
			{
				var fileInfos = new System.Collections.ArrayList();
				// For "out\logs\a.txt" on Windows this gives directory "out/logs" and file
				// "a.txt". The listing is then taken inside that directory.
				string directory = Path.GetDirectoryName(fileName)?.Replace('\\', '/');
				string file = Path.GetFileName(fileName);
				_client.Cwd(directory);
				_client.GetFileList("", fileInfos);
				// If Cwd or GetFileList throws, this step is skipped and the working directory
				// stays changed.
				_client.Cwd(ROOT_DIRECTORY);
				// string.Equals is ordinal and case-sensitive, so "A.txt" does not match "a.txt".
				return fileInfos.Count > 0 && fileInfos.Cast<TElFTPFileInfo>().Any(fileInfo => fileInfo.Name.Equals(file));
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
		}

		public bool DeleteFile(string fileName)
		{
			if (!_client.Active)
			{
				LanmeraCommonCS.ErrorLogger.addToLog("ERROR: FTP server not connected", string.Empty, LanmeraCommonCS.LogLevel.LL_ERROR);
				return false;
			}
			try
			{
				_client.Delete(fileName);
			}
			catch (Exception ex)
			{
				LanmeraCommonCS.ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Detaches the SSL error handler, forces any open connection closed with Close(true) and
		/// then disposes the client.
		/// </summary>
		public void Dispose()
		{
			if (_client == null) return;
			_client.OnSSLError -= ClientSSLError;
			if (_client.Active)
				_client.Close(true);
			_client.Dispose();
		}
	}
}
