/*
 * Keeps a collection of event logs and offers Init, Clear, SaveToFile and separate adds for
 * internal and received traps. Received traps carry a location and optional sender IPv4 and IPv6
 * addresses. IsBusy can only be set, and UpdateTrapService takes a user, a password and protocol
 * strings.
 */
using System.Collections.ObjectModel;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IMpTrapCollection 
    {  
        Collection<IEventLog> EventLogs { get; }
		void SaveToFile();
        void Clear();
        void AddInternalTrapToList(string trapText,GlobalConsts.eTrapType severity);
        void AddTrapToList(string trapText, GlobalConsts.eTrapType severity, string location, string senderIp="",string senderIpV6="");
        void Init();
        bool IsBusy { set; }
        void UpdateTrapService(string user, string password, string authProtocol, string privProtocol);
    }
}
