/*
 * Runs an FTPS server made of one TElSimpleFTPSServer listener per IPv4 address, or a single
 * listener on an address the caller names. Starting loads DefaultSettings, either the built-in
 * accounts or the caller's credentials, then configures and starts each listener. The outcome and
 * an error message go back through the callback, and on failure the listeners already started are
 * stopped. The IsRunning flag blocks a second start. Event handlers check logins against
 * DefaultSettings, put each session in the account's home folder and set security options.
 * StopServer stops all listeners and empties the SWU working folder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using SBDiskFSAdapter;
using SBFTPSServer;
using SBSimpleFTPSServer;
using SBUtils;
using WmuxCommonCS;
using ZalmeRio.Properties;
using LogLevel = WmuxCommonCS.LogLevel;

namespace ZalmeRio.Ftps
{
    public class FtpsServerWrapper : IDisposable
    {
        /// <summary>
        /// Holds every listener that passed initialisation, including one whose Start failed.
        /// StopServer stops the active ones and clears the list.
        /// </summary>
        private List<TElSimpleFTPSServer> _simpleFTPSServerList;

        public FtpsServerWrapper()
        {
            _simpleFTPSServerList = new List<TElSimpleFTPSServer>();
            // Makes sure both working folders exist before any account is pointed at them.
            CreateWorkingDirectories();
        }

        /// <summary>
        /// Empty credentials make InitFtpsServer load the built-in accounts.
        /// </summary>
        public void StartServer (Action<bool, string> callback, string onIp = "")
        {
            StartServerInternal(callback, string.Empty, string.Empty, FtpLibConst.USER_MODE_DEFAULT, onIp);
        }

		/// <summary>
		/// With the default user mode and a name other than the built-in SWU/backup user,
		/// DefaultSettings.Load rejects the request and the callback receives false.
		/// </summary>
		public void StartServer (Action<bool, string> callback, string username, string password, int userMode = FtpLibConst.USER_MODE_DEFAULT, string onIp = "")
        {
            StartServerInternal(callback, username, password, userMode, onIp);
        }

        public void StopServer()
        {
            // Cleared first, so a later StartServer call is accepted even if stopping throws.
            IsRunning = false;
            try
            {
                foreach (TElSimpleFTPSServer simpleFTPSServer in _simpleFTPSServerList)
                {
                    if (simpleFTPSServer.Active)
                        simpleFTPSServer.Stop();
                }
                _simpleFTPSServerList.Clear();

                ErrorLogger.addToLog("FTP Server stopped.", "", LogLevel.LL_INFO);
                // Only the SWU folder is emptied; the backup folder keeps its contents.
                CleanUpDirectories();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Failed to stop FTP server\n" + exc.Message, exc.StackTrace);
            }
        }

        private void StartServerInternal(Action<bool, string> callback, string username, string password, int userMode, string onIp = "")
        {
            // Returns without any callback when a server is already running or when no callback is
            // given.
            if (IsRunning || callback == null) return;
            // Set before any listener starts, so a second call made while startup is in progress
            // returns at once.
            IsRunning = true;
            string errMsg = string.Empty;
            bool success = true;
            if (!string.IsNullOrEmpty(onIp))
            {
                success = RunInitialization(onIp, username, password, userMode, out errMsg);
                callback(success, errMsg);
                if (!success)
                {
                    IsRunning = false;
                    StopServer();
                }
            }
            else
            {
                List<string> ipList = GlobalMethods.GetIpList();
                ipList.Insert(0, "127.0.0.1");
                foreach (string ip in ipList)
                {
                    IPAddress ipAddress;
                    if (IPAddress.TryParse(ip, out ipAddress) && ipAddress.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
                    {
                        success = RunInitialization(ip, username, password, userMode, out errMsg);
                        if (!success)
                        {
                            break;
                        }
                    }
                }
                // Called once after the loop with the last attempted result. If any address
                // failed, that is the failing one.
                callback(success, errMsg);
                if (!success)
                {
                    IsRunning = false;
                    // Stops the listeners that started before the failing address.
                    StopServer();
                }
            }
        }

        /// <summary>
        /// Each call makes a fresh listener. It joins the list once initialised, even if Start then
        /// fails, so StopServer still sees it.
        /// </summary>
        private bool RunInitialization(string onIp, string username, string password, int userMode, out string errMsg)
        {
            bool res = true;
            TElSimpleFTPSServer simpleFTPSServer = new TElSimpleFTPSServer();
            res = InitFtpsServer(simpleFTPSServer, username, password, userMode, out errMsg);
            if (res)
            {
                res = StartFtpServer(simpleFTPSServer, onIp, out errMsg);
                _simpleFTPSServerList.Add(simpleFTPSServer);
            }
            return res;
        }

        private bool InitFtpsServer(TElSimpleFTPSServer simpleFTPSServer, string username, string password, int userMode, out string errMsg)
        {
            errMsg = string.Empty;
            try
            {
                #region Init FTP params
                // Baseline values. StartFtpServer later overwrites the port, host, SSL mode,
                // anonymous flag and certificate store from DefaultSettings.
                simpleFTPSServer.AllowAnonymous = false;
                simpleFTPSServer.CertStorage = null;
                simpleFTPSServer.Host = null;
                simpleFTPSServer.ImplicitSSL = false;
                simpleFTPSServer.IncomingSpeedLimit = 0;
                simpleFTPSServer.OutgoingSpeedLimit = 0;
                simpleFTPSServer.Port = 21;
                simpleFTPSServer.RootDirectory = "";
                simpleFTPSServer.SessionTimeout = 360000;
                simpleFTPSServer.Tag = null;
                simpleFTPSServer.UseUTF8 = true;

                // Every listener is wired to the same handler methods below.
                simpleFTPSServer.OnTransferProgress += SimpleFtpsServerOnOnTransferProgress;
                simpleFTPSServer.OnTransferCompleted += SimpleFtpsServerOnOnTransferCompleted;
                simpleFTPSServer.OnCommandProcessed += SimpleFtpsServerOnOnCommandProcessed;
                simpleFTPSServer.OnNewConnection += SimpleFtpsServerOnOnNewConnection;
                simpleFTPSServer.OnCommandReceived += SimpleFtpsServerOnOnCommandReceived;
                simpleFTPSServer.OnAuthAttempt += SimpleFtpsServerOnOnAuthAttempt;
                simpleFTPSServer.OnBeforeNewConnection += SimpleFtpsServerOnOnBeforeNewConnection;
                simpleFTPSServer.OnCloseConnection += SimpleFtpsServerOnOnCloseConnection;
                #endregion

                const string ftpLicenseKey = "YOUR_SECUREBLACKBOX_LICENSE_KEY";
                
                SBUtils.__Global.SetLicenseKey(ftpLicenseKey);
                //загрузка настроек сервера
                if (string.IsNullOrEmpty(username) && string.IsNullOrEmpty(password))
                {
                    // The built-in accounts are used only when both credentials are empty. If just
                    // one is empty, the credential form of Load is used instead.
                    DefaultSettings.Settings.Load();
                }
                else if (!DefaultSettings.Settings.Load(username, password, userMode))
                {
                    errMsg = "Failed to init FTPS server";
                    return false;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Failed to init FTPS server. Error occurred: " + exc.Message, exc.StackTrace);
                errMsg = "Failed to init FTPS server";
                return false;
            }
            return true;
        }

        private bool StartFtpServer(TElSimpleFTPSServer simpleFTPSServer, string ip, out string errMsg)
        {
            errMsg = string.Empty;
            try
            {
                // A listener that is already active keeps its existing settings.
                if (!simpleFTPSServer.Active)
                {
                    // инициализуем файловую систему
                    simpleFTPSServer.FileSystemAdapter = new TElDiskFileSystemAdapter();

                    // применяем настройки для запуска
                    simpleFTPSServer.Port = DefaultSettings.Settings.ListeningPort;
                    // Each listener binds its own address but shares the port, passive host and
                    // certificate store from DefaultSettings.
                    simpleFTPSServer.Host = ip;
                    simpleFTPSServer.PassiveModeHost = DefaultSettings.Settings.PassiveModeHost;
                    simpleFTPSServer.ImplicitSSL = DefaultSettings.Settings.ImplicitSSL;
                    simpleFTPSServer.AllowAnonymous = DefaultSettings.Settings.AllowAnonymous;
                    simpleFTPSServer.CertStorage = DefaultSettings.Settings.CertStorage;

                    //запускаем его
                    simpleFTPSServer.Start();
                    ErrorLogger.addToLog("Server started on " + simpleFTPSServer.Host, "FTPS Server", LogLevel.LL_INFO);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Failed to start FTP server\n " + exc.Message, exc.StackTrace);
                errMsg = "Failed to start FTP server";
                return false;
            }
            return true;
        }

        /// <summary>
        /// A folder that cannot be created is only logged, and construction continues.
        /// </summary>
        private void CreateWorkingDirectories()
        {
            try
            {
                if (!System.IO.Directory.Exists(DefaultSettings.Settings.SwuFolderPath))
                    System.IO.Directory.CreateDirectory(DefaultSettings.Settings.SwuFolderPath);
                
                if (!System.IO.Directory.Exists(DefaultSettings.Settings.BackupFolderPath))
                    System.IO.Directory.CreateDirectory(DefaultSettings.Settings.BackupFolderPath);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Failed to create initial directories: " + exc.Message, exc.StackTrace);
            }
        }

        /// <summary>
        /// Deletes every file and, recursively, every subfolder inside the SWU folder, but keeps
        /// the folder itself. The first failing delete ends the cleanup and is logged.
        /// </summary>
        private void CleanUpDirectories()
        {
            try
            {
                List< System.IO.DirectoryInfo > dirInfoList = new List<System.IO.DirectoryInfo>();

                if (System.IO.Directory.Exists(DefaultSettings.Settings.SwuFolderPath))
                    dirInfoList.Add(new System.IO.DirectoryInfo(DefaultSettings.Settings.SwuFolderPath));

                if (dirInfoList.Count > 0)
                dirInfoList.ForEach((dirInfo) =>
                        {
                            dirInfo.GetFiles().ToList().ForEach( (file) => file.Delete()); 
                            dirInfo.GetDirectories().ToList().ForEach( (file) => file.Delete(true)); 
                        }
                    );
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Clean up directories failed. " + exc.Message, exc.StackTrace);
            }
        }        
        
        #region Event handlers

        private void SimpleFtpsServerOnOnCloseConnection(object sender, TElSimpleFTPSServerSessionThread session)
        {
        }

        /// <summary>
        /// Accepts every incoming connection; access is decided only at login.
        /// </summary>
        private void SimpleFtpsServerOnOnBeforeNewConnection(object sender, string remoteIp, int remotePort, ref bool reject)
        {
            reject = false;
        }

        /// <summary>
        /// Anonymous logins, in any letter case, are decided only by AllowAnonymous. Other names
        /// need an account whose stored hash matches the password. Limits and the root folder are
        /// applied only when login is allowed and an account with that exact name exists; otherwise
        /// the listener defaults stay in place.
        /// </summary>
        private void SimpleFtpsServerOnOnAuthAttempt(object sender, string username, string password, ref bool allow)
        {
            try
            {
                // The sender must be the session thread. Any other type throws here, and allow
                // keeps the value it came in with.
                TElSimpleFTPSServerSessionThread session = (TElSimpleFTPSServerSessionThread)sender;
                UserInfo info = DefaultSettings.Settings.FindUser(username);
                // A null user name passes FindUser but throws at ToLower, and the catch logs it.
                if (username.ToLower().Equals("anonymous"))
                {
                    allow = DefaultSettings.Settings.AllowAnonymous;
                    if (allow) ErrorLogger.addToLog("Access granted to anonymous user", "", LogLevel.LL_INFO);
                    else ErrorLogger.addToLog("Access denied for anonymous user", "", LogLevel.LL_ERROR);
                }
                else
                {
                    allow = info != null && info.PasswordValid(password);
                    if (allow) ErrorLogger.addToLog("Access granted to user " + username, "", LogLevel.LL_INFO);
                    else ErrorLogger.addToLog("Access denied for user " + username, "", LogLevel.LL_ERROR);
                }

                if (allow && info != null)
                {
                    // Example: a SpeedLimit of 5 gives session limits of 5000 in each direction.
                    session.IncomingSpeedLimit = info.SpeedLimit*1000;
                    session.OutgoingSpeedLimit = info.SpeedLimit*1000;
                    session.RootDirectory = info.HomeDirectory;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Authentication failed from " + username + " error:" + exc.Message, exc.StackTrace);
            }
        }

        private void SimpleFtpsServerOnOnCommandReceived(object sender, string command, string parameters, ref bool ignore)
        {
            // Every command received is processed.
            ignore = false;
        }

        private void SimpleFtpsServerOnOnNewConnection(object sender, TElSimpleFTPSServerSessionThread session)
        {
            try
            {
                /// set some client session parameters
				int secOptions = 63;
                // The value starts at 63, with the six low bits set. RequireTLS clears the bits
                // worth 1 and 8, and RequireTLSForData clears 16. With both flags on, 63 & ~1 & ~8
                // & ~16 = 38. The result is written to the session's FTPSServer object on every
                // new connection.
                if (DefaultSettings.Settings.RequireTLS)
                {
					secOptions &= ~1;
					secOptions &= ~8;
                }
                if (DefaultSettings.Settings.RequireTLSForData)
					secOptions &= ~16;
				session.FTPSServer.SecurityOptions = secOptions;

                // The same message goes to both the general log and the error log.
                GlobalMethods.Log(string.Format("Client connected from {0}:{1}", session.Socket.RemoteAddress, session.Socket.Port), false);
                ErrorLogger.addToLog(string.Format("Client connected from {0}:{1}", session.Socket.RemoteAddress, session.Socket.Port), "", LogLevel.LL_INFO);
            }
            catch (Exception exc)
            {
                // The address is included only when both the session and its socket are present.
                if (session != null && session.Socket != null)
                    ErrorLogger.addToLog(string.Format("New connection failed from {0}:{1}. {2}", session.Socket.RemoteAddress, session.Socket.Port, exc.Message), exc.StackTrace);
                else
                {
                    ErrorLogger.addToLog("New connection failed from unknown address. " + exc.Message, exc.StackTrace);
                }
            }
        }

        private void SimpleFtpsServerOnOnCommandProcessed(object sender, string command, int replyCode)
        {
        }

        private void SimpleFtpsServerOnOnTransferCompleted(object sender)
        {
         }

        private void SimpleFtpsServerOnOnTransferProgress(object sender, long progress, long total, ref bool abort)
        {
        }

        #endregion

        /// <summary>
        /// Releases nothing; StopServer has to be called to stop the listeners.
        /// </summary>
        public void Dispose()
        {
        }

        /// <summary>
        /// True from the start of StartServer until a failed start or a StopServer call.
        /// </summary>
        public bool IsRunning { get; private set; }
    }
}
