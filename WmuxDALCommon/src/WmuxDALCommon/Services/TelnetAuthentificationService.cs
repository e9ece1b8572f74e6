/*
 * Checks a user's credentials against the unit by logging in over Telnet on port 23 and
 * classifying the reply. SendTelnetRequest starts a named thread for RunTelnetRequest. That method
 * logs in, logs the raw reply, turns it into a TesnetAuthentificationResponce through
 * ParceTelnetResponce and hands the result to the callback via Dispatch.OnUiThread. Any exception,
 * including one thrown while parsing, yields a Reject result with a zero timeout.
 */
using System;
using System.Linq;
using System.Threading;
using System.Text.RegularExpressions;

using Caliburn.Micro;

using WmuxCommonCS;

using WmuxDALCommon.Common;
using WmuxDALIntefaces;

using System.Windows.Threading;



namespace WmuxDALCommon.Services
{
    public class TelnetAuthentificationService
    {
        #region props

        private const string POSITIVE_RESPONCE = "RADIUS  authentication ok";

        private string _ipAddress;
        private string _userName;
        private string _password;

        #endregion

        #region constructor

        /// <summary>
        /// Reads the address and SNMP credentials from the runtime settings resolved through IoC;
        /// the other constructor takes them directly and replaces null with empty strings.
        /// </summary>
        public TelnetAuthentificationService()
        {
            _ipAddress = IoC.Get<IRuntimeSettings>().IpAddress;
            _userName = IoC.Get<IRuntimeSettings>().SnmpUserName;
            _password = IoC.Get<IRuntimeSettings>().SnmpPassword;
        }

        public TelnetAuthentificationService(string ip, string userName, string pwd)
        {
            _ipAddress = ip ?? string.Empty;
            _userName = userName ?? string.Empty;
            _password = pwd ?? string.Empty; 
        }

        #endregion

        #region public methods

        public void SendTelnetRequest(Action<TesnetAuthentificationResponce> responce)
        {
            var telnetRequestThread = new Thread(RunTelnetRequest) { Name = "Telnet Thread" };
            telnetRequestThread.Start(responce);            
        }

        #endregion

        #region private methods and properties

        private void RunTelnetRequest(object state)
        {
            TesnetAuthentificationResponce status;
            Action<TesnetAuthentificationResponce> responceAct = (Action<TesnetAuthentificationResponce>)state;
            try
            {
                string response = string.Empty;
                using (TelnetConnection telnet = new TelnetConnection(_ipAddress, 23))
                {
                    response = telnet.Login(_userName, _password, 20000);
                }

                GlobalMethods.Log("Telnet registration:\n" + response);
                ErrorLogger.addToLog("Telnet registration:\n" + response, string.Empty, LogLevel.DetailedInfo);
                status = ParceTelnetResponce(response);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                status = ParceTelnetResponce();
            }

            // With a null callback the result is computed and logged but not delivered.
            if (responceAct != null)
            {
                Dispatch.OnUiThread(() => responceAct(status));
            }
        }

        /// <summary>
        /// Null or empty text and three exact trimmed messages are classified first. Otherwise the
        /// reply is split on newlines. The third line, lower-cased and without spaces, must equal
        /// POSITIVE_RESPONCE treated the same way; the fourth line gives the access level and the
        /// fifth the session timeout.
        /// </summary>
        private TesnetAuthentificationResponce ParceTelnetResponce(string responce = null)
        {
            if (string.IsNullOrEmpty(responce))
            {
                return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.Reject);                
            }
            
            if (responce.Trim().Equals("Login incorrect"))
            {
                return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.Reject);
            }

            if (responce.Trim().Equals("Sorry, session limit reached."))
            {
                return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.Busy);
            }

            if (responce.Trim().Equals("Maximum number of allowed users reached"))
            {
                return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.TooManyUsers);
            }

            string[] lines = responce.Split('\n');
            // The timeout is the first run of digits in the fifth line, less 30 when it is 120 or
            // more, otherwise 120: 600 becomes 570 and 100 becomes 120. A fifth line with no
            // digits makes Int32.Parse throw, which RunTelnetRequest reports as Reject.
            if (lines.Length >= 4)
            {
                var infoLine = lines[2].Trim().ToLower().Replace(" ", string.Empty);
                var goodLine = POSITIVE_RESPONCE.ToLower().Replace(" ", string.Empty);

                // check if status line is positive
                if (!infoLine.Equals(goodLine))
                {
                    return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.Reject);
                }
                
                // parce responce string
                int sessionTimeOut = Int32.Parse(Regex.Match(lines[4], @"\d+").Value);

                // subtract protection time
                int timeOutValue = (sessionTimeOut >= 120) ? sessionTimeOut - 30 : 120;

                // Either spelling of read-only access gives InsufficientAccessLevel, which still
                // carries the computed timeout.
                var status = lines[3].ToLower();
                if ( status.Contains("read-only") || status.Contains("read/only"))
                {
                    return new TesnetAuthentificationResponce(timeOutValue, TesnetAuthentificationStatus.InsufficientAccessLevel);
                }

                return new TesnetAuthentificationResponce(timeOutValue, TesnetAuthentificationStatus.Success);
            }

            return new TesnetAuthentificationResponce(0, TesnetAuthentificationStatus.Reject);
        }

        #endregion
    }

    /// <summary>
    /// Login result; the constructor multiplies the timeout by 1000, so 570 is stored as 570000,
    /// and rejected results carry 0.
    /// </summary>
    public class TesnetAuthentificationResponce
    {
        public TesnetAuthentificationResponce(int timeOut, TesnetAuthentificationStatus status)
        {
            SessionTimeOut = timeOut*1000;
            Status = status;
        }

        public int SessionTimeOut { get; private set; }
        public TesnetAuthentificationStatus Status { get; private set; }
    }
}
