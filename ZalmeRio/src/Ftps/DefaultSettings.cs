/*
 * Holds the FTPS server configuration as one shared instance: listening options, the accounts
 * allowed to log in, and the certificate store used for TLS. Load fills it in one of two ways. One
 * way adds the two built-in accounts for the SWU and backup folders. The other adds a single
 * account built from caller credentials, with a home folder chosen by the user mode. Every
 * successful path ends by reloading the server certificate from an embedded resource into the
 * in-memory store. FtpsServerWrapper reads these values when it starts each listener and when it
 * checks logins.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SBCryptoProv;
using SBCustomCertStorage;
using SBSimpleFTPSServer;
using SBTypes;
using SBUtils;
using SBX509;
using WmuxCommonCS;
using ZalmeRio.Properties;

namespace ZalmeRio.Ftps
{
    /// This module contains the default settings for the FTPS server.
	/// The default user credentials (the password) is the default certificate password.

    internal class DefaultSettings
    {
        /// <summary>
        /// Accounts checked at login; each Load path clears the list and refills it.
        /// </summary>
        private List<UserInfo> m_Users = new List<UserInfo>();

        private string m_CertificatePassword = "";
        private bool m_SettingsFound = false;
        private string m_SettingsFile = "";
        private string m_PassiveModeHost = "";
        /// <summary>
        /// FTP control port; each Load path resets it to 21 before listeners read it.
        /// </summary>
        private int m_ListeningPort = 21;
        private string m_ListeningAddress = "";
        private bool m_AllowAnonymous = false;
        private bool m_ImplicitSSL = false;
        private bool m_RequireTLS = false;
        private bool m_RequireTLSForData = false;
        /// <summary>
        /// StartFtpServer hands this same object to every listener as its CertStorage, so all
        /// listeners share one store. LoadCertificate empties and refills it.
        /// </summary>
        private TElMemoryCertStorage m_CertStorage = new TElMemoryCertStorage();

        #region Settings properties

        /// <summary>
        /// Process-wide instance; every caller in these files goes through it instead of
        /// constructing its own.
        /// </summary>
        public static DefaultSettings Settings
        {
            get { return m_Settings; }
        }

        private string CertificatePassword
        {
            set { m_CertificatePassword = value; }
        }

        #endregion
        public int ListeningPort
        {
            get { return m_ListeningPort; }
            set { m_ListeningPort = value; }
        }
        public string ListeningAddress
        {
            get { return m_ListeningAddress; }
            set { m_ListeningAddress = value; }
        }
        public string PassiveModeHost
        {
            get { return m_PassiveModeHost; }
            set { m_PassiveModeHost = value; }
        }
        public bool AllowAnonymous
        {
            get { return m_AllowAnonymous; }
            set { m_AllowAnonymous = value; }
        }
        public bool ImplicitSSL
        {
            get { return m_ImplicitSSL; }
            set { m_ImplicitSSL = value; }
        }
        public bool RequireTLS
        {
            get { return m_RequireTLS; }
            set { m_RequireTLS = value; }
        }
        public bool RequireTLSForData
        {
            get { return m_RequireTLSForData; }
            set { m_RequireTLSForData = value; }
        }
        public TElMemoryCertStorage CertStorage
        {
            get { return m_CertStorage; }
        }
        public List<UserInfo> Users
        {
            get { return m_Users; }
        }
        /// <summary>
        /// Both folders sit under GlobalConsts.NmsTempFolderPath and are recomputed on each read.
        /// </summary>
        public String SwuFolderPath
        {
            get { return System.IO.Path.Combine(GlobalConsts.NmsTempFolderPath, "SWU_ULC"); }
        }
        public String BackupFolderPath
        {
            get { return System.IO.Path.Combine(GlobalConsts.NmsTempFolderPath, "Backup"); }
        }
        /// <summary>
        /// Matches the name exactly and case-sensitively, and returns the first match or null. A
        /// null name also returns null. For example, 'OduSwu' does not find 'oduswu'.
        /// </summary>
        public UserInfo FindUser(string userName)
        {
            return userName == null ? null : m_Users.FirstOrDefault(info => info.Name.Equals(userName));
        }

        /// <summary>
        /// Appends a blank account and returns it for the caller to fill in. Names are not checked
        /// for duplicates, so FindUser returns the earlier of two accounts with equal names.
        /// </summary>
        public UserInfo AddUser()
        {
            UserInfo info = new UserInfo();
            Users.Add(info);
            return info;
        }

        /// <summary>
        /// Takes an index, not a name. An out-of-range index is caught and reported as false
        /// instead of throwing.
        /// </summary>
        public bool RemoveUser(int userNumber)
        {
            try
            {
                Users.RemoveAt(userNumber);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Created during static initialisation, before the first read of Settings.
        /// </summary>
        private static DefaultSettings m_Settings = new DefaultSettings();

        /// <summary>
        /// Loads the built-in accounts. Each certificate load first clears the store, so calling it
        /// twice leaves one copy. Exceptions are logged and returned as false.
        /// </summary>
        public bool Load()
        {
            try
            {
                LoadDefaults();
                LoadCertificate();
                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Error occured: " + exc.Message, "FTP Server");
                return false;
            }
        }

        public bool Load(string username, string password, int userMode)
        {
            try
            {
                // The shared SWU/backup user name selects the two built-in accounts with the given
                // password. Any other name needs a non-default user mode, or the load fails.
                if (username == FtpLibConst.SWU_AND_BAKUP_USER)
                {
                    LoadSwuAndBackupUserParams(password);
                }
                else
                {
                    if (userMode == FtpLibConst.USER_MODE_DEFAULT)
                    {
                        ErrorLogger.addToLog("Illegal mode", "FTPS Server");
                        return false;
                    }
                    LoadParams(username, password, userMode);
                }
                LoadCertificate();
                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Error occured: " + exc.Message, "FTP Server");
                return false;
            }
        }

        /// <summary>
        /// Replaces all accounts with a single one that uses the given password for login.
        /// USER_MODE_SWU homes it in the SWU folder, and any other non-default mode homes it in the
        /// backup folder.
        /// </summary>
        private void LoadParams(string username, string password, int userMode)
        {
            try
            {
                if (userMode == FtpLibConst.USER_MODE_DEFAULT)
                {
                    ErrorLogger.addToLog("Illegal mode", "FTPS Server");
                    return;
                }

                ListeningPort = 21;
                CertificatePassword = password;
                ImplicitSSL = false;
                RequireTLS = false;
                RequireTLSForData = false;
                AllowAnonymous = false;

                Users.Clear();

                //Add user from params 
                UserInfo info = AddUser();
                info.Name = username;
                info.HomeDirectory = userMode == FtpLibConst.USER_MODE_SWU ? SwuFolderPath : BackupFolderPath;
                // OnAuthAttempt multiplies this by 1000 for the session limits, so 0 gives session
                // limits of 0.
                info.SpeedLimit = 0;
                info.SetPassword(password);

                LoadCertificate();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Error occured: " + exc.Message, "FTPS Server");
            }
        }

        private void LoadDefaults()
        {
            // Uses the same literal that LoadCertificate passes to open the embedded certificate,
            // and makes it the password of both built-in accounts.
            LoadSwuAndBackupUserParams("CERTIFICATE_PASSWORD");
        }

        /// <summary>
        /// Resets the listener options and replaces the accounts with the two built-in ones. Both
        /// get the same password, and each is rooted in its own folder.
        /// </summary>
        private void LoadSwuAndBackupUserParams(string password)
        {
            try
            {
                ListeningPort = 21;
                CertificatePassword = password;
                ImplicitSSL = false;
                RequireTLS = false;
                RequireTLSForData = false;
                AllowAnonymous = false;
                
                Users.Clear();

                //Add user1
                UserInfo info = AddUser();
                info.Name = "oduswu";
                info.HomeDirectory = SwuFolderPath;
                info.SpeedLimit = 0;
                info.SetPassword(password);
                //Add user2
                info = AddUser();
                info.Name = "odubackup";
                info.HomeDirectory = BackupFolderPath;
                info.SpeedLimit = 0;
                info.SetPassword(password);

                LoadCertificate();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Error occured: " + exc.Message, "FTPS Server");
            }
        }

        /// <summary>
        /// Clears the store first, so a failed load leaves it empty. The certificate is added only
        /// when the embedded resource decodes with result 0 and carries a private key.
        /// </summary>
        private void LoadCertificate()
        {
            CertStorage.Clear();

            TElX509Certificate cert = new TElX509Certificate();
            try
            {
                if (cert.LoadFromBufferAuto(Resources.FtpsSrv, 0, Resources.FtpsSrv.Length, "CERTIFICATE_PASSWORD") == 0 && cert.PrivateKeyExists)
                    CertStorage.Add(cert, true);
                else
                    ErrorLogger.addToLog("Cannot load FTPS server certificate!", "FTP Server", LogLevel.LL_ERROR);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog("Failed load FTPS server certificate!" + exc.Message, exc.StackTrace);
            }
        }
    }
}
