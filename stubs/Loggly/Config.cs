// Stand-in for the Loggly client's configuration (Loggly.Config): the global transport settings
// that SysLogger fills in before it creates a LogglyClient.
namespace Loggly.Config
{
    public enum LogTransport
    {
        Https,
        SyslogUdp,
        SyslogTcp,
        SyslogSecure
    }

    public class TransportConfiguration
    {
        public LogTransport LogTransport { get; set; }
        public string EndpointHostname { get; set; }
        public int EndpointPort { get; set; }
    }

    public class LogglyConfig
    {
        private static readonly LogglyConfig s_instance = new LogglyConfig();

        public static LogglyConfig Instance
        {
            get { return s_instance; }
        }

        public TransportConfiguration Transport { get; set; }

        /// <summary>The application name written into each syslog line.</summary>
        public string ApplicationName { get; set; } = "WmuxManager";
    }
}
