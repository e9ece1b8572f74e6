/*
 * Declares the two helper contracts that ServiceStarter exposes: one starts and stops the FTPS
 * service, the other talks to the trap receiver over Thrift.
 */
namespace MultiServiceStarter
{
    public interface IMbsHelper
    {
        bool RunFtpService();
        bool StopFtpService();
    }

    public interface IWinSnmpHelper
    {
        bool UpdateTrapService(string user, string password, string authProtocol, string privProtocol, out string message, int newPort = -1); 
        int GetTrapServiceVersion(out string errorMessage);
        /// <summary>The trap receiver's Thrift port (020's third start argument).</summary>
        int ServerPort { get; set; }
    }
}
