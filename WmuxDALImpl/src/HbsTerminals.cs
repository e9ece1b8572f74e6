/*
 * Data contracts for fixed-device settings: FixDevices maps integer keys to settings, and
 * FixDeviceSettings holds one device's identity, antenna mode, timeslots, resource type, delay
 * sensitivity, and QoS, VLAN and Ethernet data.
 */
using System.Collections.Generic;

using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALImpl.Holders;

namespace WmuxDALImpl
{
    /// <summary>
    /// The KnownType entry lets dictionary values typed as IFixDeviceSettings serialize as
    /// FixDeviceSettings.
    /// </summary>
    [DataContract(Name = "FixDevices", Namespace = "")]
    [KnownType(typeof(FixDeviceSettings))]
    public class FixDevices : Model, IFixDevices
    {
        /// <summary>
        /// DataContractSerializer does not run this constructor when reading, so the dictionary
        /// then comes from the stored data.
        /// </summary>
        public FixDevices()
        {
            FixDevicesSettings = new Dictionary<int, IFixDeviceSettings>();
        }

        [DataMember]
        public Dictionary<int, IFixDeviceSettings> FixDevicesSettings { get; private set; }
    }

    /// <summary>
    /// Interface-typed members and enums are listed as known types so their concrete values can be
    /// serialized.
    /// </summary>
    [DataContract(Name = "FixDeviceSettings", Namespace = "")]
    [KnownType(typeof(GlobalConsts.eAntennaTxMode))]
    [KnownType(typeof(BLConsts.HsuResourceTypes))]
    [KnownType(typeof(BLConsts.HsuDelaySensitivities))]
    [KnownType(typeof(QosCpeData))]
    [KnownType(typeof(CVlanConfig))]
    [KnownType(typeof(EthernetCpe))]
    class FixDeviceSettings : IFixDeviceSettings
    {
        /// <summary>
        /// Deserialization skips this constructor, so a file without AntennaMode yields the enum's
        /// default rather than sInvalidTxMode.
        /// </summary>
        public FixDeviceSettings()
        {
            AntennaMode = GlobalConsts.eAntennaTxMode.sInvalidTxMode;
        }

        [DataMember]
        public int CpeId { get; set; }
        [DataMember]
        public GlobalConsts.eAntennaTxMode AntennaMode { get; set; }
        [DataMember]
        public string MacAddress { get; set; }
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public string Location { get; set; }
        [DataMember]
        public string GeoLocation { get; set; }
        [DataMember]
        public int TimeSlots { get; set; }
        [DataMember]
        public int TimeSlotsUL { get; set; }
        [DataMember]
        public BLConsts.HsuResourceTypes HsuResourceType { get; set; }
        [DataMember]
        public BLConsts.HsuDelaySensitivities DelaySensitivity { get; set; }
        [DataMember]
        public IQosCpeData QosData { get; set; }
        [DataMember]
        public IVlanConfig VlanData { get; set; }
        [DataMember]
        public IEthernetCpe EthernetData { get; set; }
    }
}
