/*
 * Sends application messages to a syslog server over TCP through the Loggly client, as a
 * process-wide singleton. StartSysLogger points the shared Loggly transport at the given host and
 * port, 514 by default, and stores a new client in a static field. Log sends through that field
 * under a lock and does nothing until Start has run or after StopSysLogger clears it. Every method
 * catches exceptions and writes them to ErrorLogger instead of throwing.
 */
using System;
using Loggly.Config;
using Loggly;

namespace WmuxCommonCS.Modules.Classes
{
    public sealed class SysLogger : Singleton<SysLogger>, IDisposable
    {
        #region Scope Members

        private static readonly object LockObject = new object();
        /// <summary>
        /// The field is static, so the instance setter and the static Log share one client; null
        /// means logging is off.
        /// </summary>
        private static ILogglyClient _loggly;
        #endregion

        #region Constructors

        private SysLogger()
        {
        }

        #endregion

        #region Interface Members

        ILogglyClient Loggly
        {
            set { _loggly = value; }
        }

        public static void StartSysLogger(string serverIp, int port = 514)
        {
            try
            {
                var config = new TransportConfiguration
                {
                    LogTransport = LogTransport.SyslogTcp,
                    EndpointHostname = serverIp,
                    EndpointPort = port
                };

                // The transport is set before the client is created; a second Start overwrites
                // both the global transport and the stored client.
                LogglyConfig.Instance.Transport = config;
                
                Instance.Loggly = new LogglyClient();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }



        public static void StopSysLogger()
        {
            try
            {
                if (Instance != null)
                {
                    Instance.Loggly = null;
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        public static void Log(string message,
                               GlobalConsts.SysLogLevel level = GlobalConsts.SysLogLevel.Information,
                               GlobalConsts.SysLogFacility facility = GlobalConsts.SysLogFacility.User)
        {
            try
            {
                if (_loggly == null) return;

                lock (LockObject)
                {
                    var logglyEvent = new LogglyEvent {Syslog = {Level = level, Facility = facility}};
                    logglyEvent.Data.Add(message);
                    _loggly.Log(logglyEvent);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }
        #endregion
    }
}
