/*
 * Per-CPE settings bundle in which every member is settable: identity, antenna mode, TimeSlots and
 * TimeSlotsUL counts, HSU resource type and delay sensitivity, plus QoS, VLAN and Ethernet
 * sub-models.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IFixDeviceSettings 
    {
        int CpeId { get; set; }
        GlobalConsts.eAntennaTxMode AntennaMode { get; set; }
        string MacAddress { get; set; }
        string Name { get; set; }
        string Location { get; set; }
        string GeoLocation { get; set; }
        int TimeSlots { get; set; }
        int TimeSlotsUL { get; set; }
        BLConsts.HsuResourceTypes HsuResourceType { get; set; }
        BLConsts.HsuDelaySensitivities DelaySensitivity { get; set; }

        IQosCpeData QosData { get; set; }

        IVlanConfig VlanData { get; set; }

        IEthernetCpe EthernetData { get; set; }
    }
}
