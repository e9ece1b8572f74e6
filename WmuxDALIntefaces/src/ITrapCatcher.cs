/*
 * Trap receiver: StartServer takes a port and returns a bool, and received traps arrive through
 * the RecievedTrapMesage event as ResponseTrapEventArgs. UpdateTrapService takes a user, password
 * and protocol names.
 */
using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ITrapCatcher
    {
        event EventHandler<ResponseTrapEventArgs> RecievedTrapMesage;

        void ClearTrapCatcher();

        void StopServer();

        bool StartServer(int port);

        void UpdateTrapService(String user, String password, String authProtocol, String privProtocol);
    }
}
