/*
 * Holds the serializable settings for one mobility level: antenna mode, slot counts, delay
 * sensitivity, rate index, and the QoS, VLAN and MIR parts that SetLevelData stages and sends. The
 * data contract uses a fixed name and an empty namespace, so the serialized element names do not
 * depend on the CLR namespace.
 */
using System.Runtime.Serialization;

using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;

using WmuxDALIntefaces;

using WmuxDALImpl.Holders;

namespace WmuxDALImpl
{
    /// <summary>
    /// The KnownType list lets DataContractSerializer read and write the concrete classes behind
    /// the interface-typed members.
    /// </summary>
    [DataContract(Name = "LevelSettings", Namespace = "")]
    [KnownType(typeof(eAntennaTxMode))]
    [KnownType(typeof(MobilityLevels))]
    [KnownType(typeof(HsuDelaySensitivities))]
    [KnownType(typeof(QosCpeData))]
    [KnownType(typeof(CVlanConfig))]
    [KnownType(typeof(EthernetCpe))]
    public class LevelSettings : ILevelSettings
    {
        #region ILevelSettings Members

        [DataMember]
        public MobilityLevels Id { get; set; }

        [DataMember]
        public eAntennaTxMode AntennaMode { get; set; }

        [DataMember]
        public int TimeSlots { get; set; }

        [DataMember]
        public int TimeSlotsUL { get; set; }

        [DataMember]
        public HsuDelaySensitivities DelaySensitivity { get; set; }

        [DataMember]
        public int Count { get; set; }

        [DataMember]
        public int RateIndex { get; set; }

        [DataMember]
        public IQosCpeData QosData { get; set; }

        [DataMember]
        public IVlanConfig VlanData { get; set; }

        [DataMember]
        public IEthernetCpe EthernetData { get; set; }

        #endregion
        #region Constructor

        public LevelSettings()
        {
            // Holds -1 cast to eAntennaTxMode until assigned. DataContractSerializer does not run
            // this constructor, so a deserialized object whose data lacks AntennaMode gets 0
            // instead.
            AntennaMode = (eAntennaTxMode)(-1);
        }

        #endregion
    }
}
