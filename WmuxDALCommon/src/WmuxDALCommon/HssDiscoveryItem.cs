/*
 * Holds the fields of one discovered HSS device and writes them as one delimited text row, and
 * GenerateHeader writes the matching header row. GenerateHeader and ToRawString store their
 * separator in the static Delimiter, and ToString reads it, so every item uses the separator that
 * was set last. The constructor also resets Delimiter to a comma, so creating an item after
 * GenerateHeader changes the separator of all later rows. Enum fields go through converters to
 * text, while string fields are appended as they are.
 */
using System;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon.Converters;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon
{
    public class HssDiscoveryItem : IHssDiscoveryItem
    {
        public string Domain { get; set; }
        public string IpAddress { get; set; }
        public string Ipv6Address { get; set; }
        public eHSSOperatingStates HssRole { get; set; }
        public HssSyncProtocols HssSupport { get; set; }
        public HssSyncProtocols SyncProto { get; set; }
        public HssEthernetSyncStatuses SyncStatus { get; set; }
        public string Location { get; set; }
        public eHSSExtPulseTypes RfpType { get; set; }
        public string VlanId { get; set; }
        public string VlanPriority { get; set; }
        public string DeviceName { get; set; }
        public IsuState IsuState { get; set; }
        public string TcMode { get; set; }
        
        /// <summary>
        /// Static, so one value is shared by every item; code outside this class can set it but
        /// only this class can read it.
        /// </summary>
        public static string Delimiter { private get; set; }
        /// <summary>
        /// Resets the shared separator for all items, not just this one.
        /// </summary>
        public HssDiscoveryItem() { Delimiter = ","; }

        /// <summary>
        /// The delimiter argument becomes the shared Delimiter, so the header and the rows that
        /// ToString writes after it use the same separator.
        /// </summary>
        public static string GenerateHeader(string delimiter = ",")
        {
            Delimiter = delimiter;

            var sb = new StringBuilder();
            // The thirteen column titles must stay in the same order as the values in ToString.
            // Each title is followed by the delimiter, the last one included, so the line ends
            // with a delimiter and then a newline.
            sb.Append("Domain").Append(Delimiter)
                .Append("IP Address").Append(Delimiter)
                .Append("IPv6 Address").Append(Delimiter)
                .Append("Device Name").Append(Delimiter)
                .Append("HSS Role").Append(Delimiter)
                .Append("HSS Support").Append(Delimiter)
                .Append("Enabled HSS protocol").Append(Delimiter)
                .Append("Sync Status").Append(Delimiter)
                .Append("Location").Append(Delimiter)
                .Append("RFP Type").Append(Delimiter)
                .Append("VLAN ID").Append(Delimiter)
                .Append("VLAN Priority").Append(Delimiter)
                .Append("TC Mode").Append(Delimiter)
                .Append(Environment.NewLine);
            return sb.ToString();
        }

        public override string ToString()
        {
            var rfpTypeConverter = new HssRfpConverter();
            var opStatesConvertor = new HssOpStatesConverter();
            var protocolsConverter = new HssProtocolsConverter();
            var protocolsSupportConverter = new HssProtocolsSupportConverter();
            var syncStatesConvertor = new HssEthernetSyncStatesConvertor();
            
            var sb = new StringBuilder();

            // A null string property appends nothing, so that column is left empty between two
            // delimiters.
            sb.Append(Domain).Append(Delimiter)
                .Append(IpAddress).Append(Delimiter)
                .Append(Ipv6Address).Append(Delimiter)
                .Append(DeviceName).Append(Delimiter)
                .Append(opStatesConvertor.Convert(HssRole,null,null,null)).Append(Delimiter)
                .Append(protocolsSupportConverter.Convert(HssSupport, null, null,null)).Append(Delimiter)
                .Append(protocolsConverter.Convert(SyncProto, null, null,null)).Append(Delimiter)
                .Append(syncStatesConvertor.Convert(SyncStatus,null,null,null)).Append(Delimiter)
                .Append(Location).Append(Delimiter)
                .Append(rfpTypeConverter.Convert(RfpType, null, null,null)).Append(Delimiter)
                .Append(VlanId).Append(Delimiter)
                .Append(VlanPriority).Append(Delimiter)
                .Append(TcMode).Append(Delimiter)
                .Append(Environment.NewLine);
            return sb.ToString();
        }

        /// <summary>
        /// The separator given here, a tab by default, stays set for later ToString calls on any
        /// item.
        /// </summary>
        public string ToRawString(string delimeter = "\t")
        {
            Delimiter = delimeter;
            return ToString();
        }
    }
}
