/*
 * Holds writable settings for one mobility level: antenna mode, two time slot counts, delay
 * sensitivity, a count, a rate index and nested QoS, VLAN and Ethernet data.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ILevelSettings
    {
        BLConsts.MobilityLevels Id { get; set; }
        GlobalConsts.eAntennaTxMode AntennaMode { get; set; }
        int TimeSlots { get; set; }
        int TimeSlotsUL { get; set; }
        BLConsts.HsuDelaySensitivities DelaySensitivity { get; set; }
        int Count { get; set; }
        int RateIndex { get; set; }
        IQosCpeData QosData { get; set; }
        IVlanConfig VlanData { get; set; }
        IEthernetCpe EthernetData { get; set; }
    }
}
