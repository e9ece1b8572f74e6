/*
 * Data contract carrying a proxy endpoint, an SNMP feature value, a list of device endpoints and a
 * session id; every property is a serialized data member.
 */
using System.Collections.Generic;
using System.Net;
using System.Runtime.Serialization;

namespace WmuxCommonCS
{
    [DataContract]
        public class StarterParams_old
        {
            [DataMember]
            public IPEndPoint ProxyIPEndPoint { get; set; }
            [DataMember]
            public int SNMPcFeature { get; set; }
            [DataMember]
            public List<IPEndPoint> DevicesIpList { get; set; }
            [DataMember]
            public string SessionId { get; set; }

            public StarterParams_old()
            {
            }
        }
}
