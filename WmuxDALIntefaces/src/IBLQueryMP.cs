/*
 * Describes one query for the business-logic service, the type that IBLService.EnqueueQuery
 * accepts. Its session, community, variable list, stage, key and business-logic type are
 * read-only. The community string, SNMP user and password, target IP, low-throughput flag, SNMP
 * mode, indirect upgrade flag and v3 authentication and privacy modes can be set. IEquatable lets
 * implementations compare two queries by value.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IBLQueryMP :IEquatable<IBLQueryMP> 
    {
        string SesId { get; }

        GlobalConsts.eCommunityType Community { get; }

        List<string> Variables { get; }

        GlobalConsts.eQueryStages QueryType { get; }

        string Key { get; }

        GlobalConsts.eBusinessLogicTypes BLype { get; }

        string CommunityString { get; set; }

        string SnmpUserName { get; set; }

        string SnmpPassword { get; set; }

        string IPAddress { get; set; }

        bool IsLowTput { get; set; }

        GlobalConsts.SnmpMode SnmpMode { get; set; }

        bool IndirectSoftwareUpgrade { get; set; }

        GlobalConsts.AuthenticationMode AuthMode { get; set; }
        GlobalConsts.SnmpV3PrivacyMode PrivacyMode { get; set; }
    }
}
