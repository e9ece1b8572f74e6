/*
 * Syslog forwarding settings: enable flag, server IP as a string and an integer port.
 */
namespace WmuxDALIntefaces.RW_Tools
{
    public interface ISyslogSettings
    {
        bool EnableSyslogging { get; set; }
        string ServerIp { get; set; }
        int Port { get; set; }
    }
}
