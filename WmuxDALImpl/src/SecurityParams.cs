/*
 * Carries three community strings as a data contract named Security with an empty namespace, so
 * they can be serialized.
 */
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "Security", Namespace = "")]
    public class SecurityParams : Model, ISecurityParams
    {
        [DataMember]
        public string ReadCommunity { get; set; }
        [DataMember]
        public string ReadWriteCommunity { get; set; }
        [DataMember]
        public string TrapCommunity { get; set; }


    }
}
