/*
 * Checks the login form values in a fixed order and reports the first failure through the
 * LoginResult passed in, returning at once. The order is: target IP format, then (when a login is
 * requested) password shape and a match against the password expected for the user type, then the
 * local host address, SNMP community strings or credentials by SNMP mode, the info file refresh,
 * and lastly the proxy address. Each failure sets HasError, a message, an icon type and the
 * user-input connection error. On the way it writes the chosen target address into the runtime
 * settings.
 */
using System;
using System.Net;
using Microsoft.Win32;
using WmuxBusinessLogic;
using WmuxCommonCS;
using Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;

namespace WmuxBusinessLogic.Modules.Classes.Helpers
{
    class AccessHelper
    {
        /// <summary>
        /// This method is responsible for validating the login parameters passed by the Login Presenter.
        /// All validation and authentication is done in this situation and the answer is presented in the result variable
        /// </summary>
        /// <param name="loginParams">Object that holds all the user entered parameters</param>
        /// <param name="result">This is the data the DALImpl returns to the BLgic</param>
        public static void ValidateLoginParameters(LoginParams loginParams, LoginResult result)
        {
            // Settings come from the Caliburn.Micro IoC container; the target address chosen below
            // is stored in them.
            IRuntimeSettings runtimeSettings = IoC.Get<IRuntimeSettings>();
            // The next check treats a null result as a bad format, unless the text is the
            // broadcast keyword, which is handled further down.
            IPAddress ipAddress = GlobalMethods.GetIpValue(loginParams.IpAddress);

            if (ipAddress == null &&
                loginParams.IpAddress.Equals(GlobalConsts.WmuxBroadcast) == false)
            {
                result.HasError = true;
                result.ErrorMessage = GlobalResource.frmLoginMsg_BadFormat;
                result.ErrorType = GlobalConsts.eNotifyIcon.info;
                result.IsIpValid = false;
                result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                return;
            }

            // Stored right away, before the later checks, so the settings keep this address even
            // if a later step fails; the broadcast keyword is stored later instead.
            if (loginParams.IpAddress.Equals(GlobalConsts.WmuxBroadcast) == false)
            {
                runtimeSettings.IpAddress = ipAddress.ToString();
            }

            if (loginParams.WithLogin)
            {
                // Password checks run only when a login is requested; otherwise the flow goes
                // straight to the address checks.
                if (string.IsNullOrEmpty(loginParams.Password))
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.frmLoginMsg_EnterPassword; //"Please Enter Password";
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsPasswordValid = false;
                    return;
                }

                // Minimum length is 5, so a 4-character password such as "abcd" is rejected here.
                if (loginParams.Password.Length < 5) //Empty pwd covered earlier
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.frmLoginMsg_PasswordMinSize;
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsPasswordValid = false;
                    return;
                }

                // A password holding any of # @ | * ? is refused before any registry access, for
                // example "abc#12".
                if ((loginParams.Password.IndexOf("#") != -1) ||
                    (loginParams.Password.IndexOf("@") != -1) ||
                    (loginParams.Password.IndexOf("|") != -1) ||
                    (loginParams.Password.IndexOf("*") != -1) ||
                    (loginParams.Password.IndexOf("?") != -1))
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.frmLoginMsg_InvalidChars;
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsPasswordValid = false;
                    return;
                }

                // Validate the password against the one saved in the registry.
                string tmpPassword;
                // Each registry read walks HKEY_CURRENT_USER\SOFTWARE\<company name>\<manager name
                // with spaces removed>. OpenSubKey returns null for a missing key, so a missing
                // level makes the chained call throw, which lands in the catch below.
                try
                {
                    object varTmpPassword;
                    // The expected password comes from a different source for ADMIN, for INSTALL,
                    // and for every other user type.
                    if (loginParams.UserType == GlobalConsts.eUserType.ADMIN)
                    {
                         varTmpPassword = Registry.CurrentUser.OpenSubKey("SOFTWARE", false).
                            OpenSubKey(runtimeSettings.CompanyName, false).
                            OpenSubKey(runtimeSettings.ManagerName.Replace(" ","").Trim(), false).GetValue("InstAdmin");
                        // For ADMIN the value compared is read from the application settings key,
                        // not from the registry value read just above.
                        tmpPassword = GlobalMethods.GetAppSettingsKey("logininstuser");
                    }
                    else if (loginParams.UserType == GlobalConsts.eUserType.INSTALL)
                    {
                        varTmpPassword = Registry.CurrentUser.OpenSubKey("SOFTWARE", false).
                            OpenSubKey(runtimeSettings.CompanyName, false).
                            OpenSubKey(runtimeSettings.ManagerName.Replace(" ", "").Trim(), false).GetValue("InstPsw");
                        // A missing value, or a stored value equal to the marker noted at the end
                        // of the line, makes the code seed the registry from the application
                        // settings.
                        if (varTmpPassword == null || varTmpPassword.ToString().Equals("bAwfizVXdukBAAq5vqJcyyENqg8LHNEJ1HMYHdXYedK=")) //empty value encrypted
                        {

                            // The seed is encrypted before it is written because the value is
                            // decrypted again below.
                            string rev_ins_pass = CAESCrypto.EncryptString(GlobalMethods.GetAppSettingsKey("logininstpass"));

                            Registry.CurrentUser.OpenSubKey("SOFTWARE", true).
                            OpenSubKey(runtimeSettings.CompanyName, true).
                            OpenSubKey(runtimeSettings.ManagerName.Replace(" ", ""), true).SetValue("InstPsw",rev_ins_pass);

                            // Read back after writing, so the decrypt step below works on the
                            // value as the registry stores it.
                            varTmpPassword = Registry.CurrentUser.OpenSubKey("SOFTWARE", false).
                            OpenSubKey(runtimeSettings.CompanyName, false).
                            OpenSubKey(runtimeSettings.ManagerName.Replace(" ", "").Trim(), false).GetValue("InstPsw");
                        }

                        // The registry holds the password encrypted; the decrypted text is what
                        // the entered password is compared against.
                        tmpPassword = WmuxCommonCS.CAESCrypto.DecryptString(varTmpPassword.ToString());
                    }
                    else
                    {
                        // Other user types read the "password" value; GetValue returns the default
                        // given in the call when the value is absent, so a missing value does not
                        // throw.
                        object pas = Registry.CurrentUser.OpenSubKey("SOFTWARE", false).
                            OpenSubKey(runtimeSettings.CompanyName, false).
                            OpenSubKey(runtimeSettings.ManagerName.Replace(" ", "").Trim(), false).GetValue("password", "admin");
                        // Convert.ToString turns the registry object into the string to compare
                        // against.
                        tmpPassword = Convert.ToString(pas);
                    }
                }
                catch (Exception)
                {
                    // Any registry or decryption failure is reported as a broken installation
                    // naming the manager from the runtime settings, with an error icon rather than
                    // info.
                    result.HasError = true;
                    result.ErrorMessage = runtimeSettings.ManagerName + " need to be installed again";
                    result.ErrorType = GlobalConsts.eNotifyIcon.error;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsPasswordValid = false;
                    return;
                }

                // The comparison is ordinal and case-sensitive: "Secret" does not match "secret".
                if (loginParams.Password.Equals(tmpPassword) == false)
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalConsts.WmuxInvalidPasswordRetry; // "Invalid password. Please retry."
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsPasswordValid = false;
                    return;
                }
            }

            if (loginParams.IpAddress.Equals(GlobalConsts.WmuxBroadcast) ||
                loginParams.IpAddress.Equals(IPAddress.Broadcast.ToString()))
            {
                string tmpHostAddress = CValidateIPs.GetLocalIPAddress();
                if ((tmpHostAddress == "0.0.0.0") ||
                    (tmpHostAddress == "127.0.0.1"))
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.frmLoginMsg_NoHostDefinedDHCP;
                    result.ErrorType = GlobalConsts.eNotifyIcon.error;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsIpValid = false;
                    return;
                }

                runtimeSettings.IpAddress = IPAddress.Broadcast.ToString();
            }
            else if (string.IsNullOrEmpty(loginParams.IpAddress) == false)
            {
                // A unicast target also needs a usable local address: the same test as above, with
                // a different message.
                string tmpHostAddress = CValidateIPs.GetLocalIPAddress();
                if ((tmpHostAddress == "0.0.0.0") ||
                    (tmpHostAddress == "127.0.0.1"))
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.frmLoginMsg_NoHostDefined;
                    result.ErrorType = GlobalConsts.eNotifyIcon.error;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.IsIpValid = false;
                    return;
                }
            }
            else
            {
                // Reached when the address text is empty and matches neither broadcast form.
                result.HasError = true;
                result.ErrorMessage = GlobalResource.frmLoginMsg_InvalidIp;
                result.ErrorType = GlobalConsts.eNotifyIcon.info;
                result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                result.IsIpValid = false;
                return;
            }

            string errorMsg = string.Empty;
            // The read-only community is validated only in SNMP modes other than V3; on failure
            // errorMsg carries the validator's own reason, and OpenOptions is flagged.
            if ((runtimeSettings.LoginSnmpVersion != GlobalConsts.SnmpMode.V3) &&
                (GlobalMethods.isCommunityTextValid(loginParams.ReadOnlyCommunity, ref errorMsg, String.Empty, false) == false))
            {
                result.HasError = true;
                result.ErrorMessage = errorMsg;
                result.ErrorType = GlobalConsts.eNotifyIcon.info;
                result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                result.OpenOptions = true;
                result.IsReadOnlyCommunityValid = false;
                return;
            }

            // An SNMP user name and password are required in every mode except V2c, so V3 needs
            // both.
            if (runtimeSettings.LoginSnmpVersion != GlobalConsts.SnmpMode.V2c)
            {
                if (string.IsNullOrEmpty(loginParams.SnmpUserName) ||
                    string.IsNullOrEmpty(loginParams.SnmpPassword))
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.EnterSnmpUserNameAndPassword; //"Please enter SNMP user name and password.";
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.OpenOptions = true;
                    return;
                }
            }

            // Read-only users skip the read-write community check; every other user type needs a
            // valid one unless the mode is V3.
            if (loginParams.UserType != GlobalConsts.eUserType.READ)
            {
                // Cleared before reuse so only this check's message can be reported.
                errorMsg = string.Empty;
                if ((runtimeSettings.LoginSnmpVersion != GlobalConsts.SnmpMode.V3) &&
                    (GlobalMethods.isCommunityTextValid(loginParams.ReadWriteCommunity, ref errorMsg, String.Empty, true) == false))
                {
                    result.HasError = true;
                    result.ErrorMessage = errorMsg;
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.OpenOptions = true;
                    result.IsReadWriteCommunityValid = false;
                    return;
                }
            }

            bool errRead = false;
            GlobalConsts.eErrorsNumbers errNumber = GlobalConsts.eErrorsNumbers.NoError;
            GlobalConsts.eNotifyIcon errorType = GlobalConsts.eNotifyIcon.info;

            // Refreshes the shared info object with the first word of the company info name;
            // errRead and errNumber report the outcome by ref.
            GlobalConsts.m_Info.Refresh(GlobalConsts.WmuxCompanyInfoName.Split(' ')[0], "F58", "F58", ref errRead, ref errNumber);

            // check INFO file read:
            if (errRead)
            {
                // The message is built from the error number returned by the refresh.
                result.HasError = true;
                result.ErrorMessage = GlobalMethods.promptInfoFileError(errNumber);
                result.ErrorType = GlobalConsts.eNotifyIcon.error;
                result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                return;
            }

            // Proxy settings are checked last, and only when a proxy is chosen.
            if (loginParams.WithProxy)
            {
                // Validate that the IP address is a valid address
                IPAddress tmpIpAddress = null;
                // An address that yields null here stops the login and flags OpenOptions, as the
                // SNMP failures do.
                tmpIpAddress = GlobalMethods.GetIpValue(loginParams.ProxyIpAddress);
                if (tmpIpAddress == null)
                {
                    result.HasError = true;
                    result.ErrorMessage = GlobalResource.ipInvalidRnmsIp;
                    result.ErrorType = GlobalConsts.eNotifyIcon.info;
                    result.ConnectionErrorType = ConnectionToDeviceErrors._ERROR_USER_INPUT;
                    result.OpenOptions = true;
                    result.IsProxyIpValid = false;
                    return;
                }

                if ((runtimeSettings.IpAddress.Equals(IPAddress.Broadcast.ToString())) ||
                    (loginParams.IpAddress.Equals("0.0.0.0")) ||
                    (loginParams.IpAddress.Equals("127.0.0.1")))
                    result.UncheckWithProxy = true;
            }
        }
    }
}
