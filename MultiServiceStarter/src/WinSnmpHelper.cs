/*
 * Client side of the trap receiver's Thrift interface on the local machine. Each call opens a new
 * TSocket to localhost on ServerPort with the binary protocol, makes its requests, then flushes
 * and closes the socket. UpdateTrapService sends user credentials and, if asked, a new destination
 * port, and returns a text message for each outcome; GetTrapServiceVersion returns the service's
 * version, or -1 on failure.
 */
using System;
using Thrift.Protocol;
using Thrift.Transport;
using TrapInfo.Thrift;

namespace MultiServiceStarter
{
    internal class WinSnmpHelper : IWinSnmpHelper
    {
        /// <summary>
        /// The trap receiver's Thrift endpoint on the local machine: 9024, or the port that the
        /// manager passes the service as its third start argument (ServiceStarter.RunNmsTrapService).
        /// </summary>
        public int ServerPort { get; set; } = 9024;
        private const string LOCL_HOST = @"localhost";

        public bool UpdateTrapService(string user, string password, string authProtocol, string privProtocol, out string message, int newPort = -1)
        {
            // Checked before any connection is made; the auth and privacy protocols may be empty.
            if (String.IsNullOrEmpty(user) || String.IsNullOrEmpty(password))
            {
                message = @"WinSnmpHelper: User or password is empty";
                return false;
            }
            try
            
            {
                TTransport transport = new TSocket(LOCL_HOST, ServerPort);
                var client = new TrapInfoService.Client(new TBinaryProtocol(transport));
                transport.Open();

                var trapInfo = new TrapInfo.Thrift.TrapInfo
                {
                    User = user,
                    Password = password,
                    AuthProtocol = authProtocol,
                    PrivProtocol = privProtocol
                };

                // Success means the user was added; PublicUser and UpdateUser both produce the
                // same "updated" message.
                var status = client.UpdateNMSTrapService(trapInfo);

                switch (status)
                {
                    case TrapInfo.Thrift.Status.Success:
                        message = string.Format(@"WinSnmpHelper: user {0} added to trap service", user);
                        break;
                    case TrapInfo.Thrift.Status.PublicUser:
                        message = string.Format(@"WinSnmpHelper: user {0} parameters updated in trap service", user);
                        break;
                    case TrapInfo.Thrift.Status.UpdateUser:
                        message = string.Format(@"WinSnmpHelper: user {0} parameters updated in trap service", user); ;
                        break;
                    default:
                        message = @"WinSnmpHelper: Unknown switch parameter.";
                        break;
                }
                // -1 is the default and means keep the current destination port; any other value,
                // 0 included, is sent as it is.
                if (newPort != -1)
                    client.UpdateDestinationPort(newPort);

                // Any socket or Thrift error above, such as a refused connection when nothing
                // listens on ServerPort, lands in the catch and returns false with the exception
                // text.
                transport.Flush();
                transport.Close();
            }
            catch (Exception exception)
            {
                message = string.Format(@"{0}{1}{2}", exception.Message, Environment.NewLine, exception.StackTrace);
                return false;
            }
            return true;
        }

        public int GetTrapServiceVersion(out string errorMessage)
        {
            errorMessage = String.Empty;
            // -1 signals failure; errorMessage stays empty on success and on error holds the stack
            // trace followed by the message.
            int version = -1;
            
            try
            {
                TTransport transport = new TSocket(LOCL_HOST, ServerPort);
                var client = new TrapInfoService.Client(new TBinaryProtocol(transport));

                transport.Open();
                version = client.GetVersion();

                transport.Flush();
                transport.Close();
            }
            catch (Exception exception)
            {
                errorMessage = String.Format("{0}{1}{2}", exception.StackTrace, Environment.NewLine, exception.Message);
            }
            return version;
        }
    }
}
