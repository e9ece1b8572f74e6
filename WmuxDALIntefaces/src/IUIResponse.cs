/*
 * A UI response carrying a session id, a settable SNMP message id, the interrupt, the community
 * type, the SNMP error status and an object DataObject that callers cast to the type they expect.
 */
using System;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface IUIResponse
    {
        String SessionID { get; }

        int SnmpMsgID { get; set; }

        eMPBLInterrupts Interrupt { get; }

        eCommunityType Community { get; }

        ErrorStatusSNMP ErrorStatus { get; }

        object DataObject { get;  }
    }
}
