/*
 * Holds one Ethernet HSC row and formats it as delimited text for export. The separator is a
 * single static Delimiter shared by every instance. The constructor resets it to a comma, while
 * GenerateHeader and ToRawString set it to the value the caller passes in. A header and its rows
 * therefore match only if nothing changes Delimiter between those calls. For example, creating a
 * new EthernetHsc after GenerateHeader("\t") switches later ToString output back to commas.
 */
using System;
using System.Text;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon.Converters;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class EthernetHsc : Model, IEthernetHsc
    {
        public string Name { get; set; } 
        public string Ip { get; set; } 
        public string Ipv6 { get; set; } 
        public GlobalConsts.HssEthernetSyncStatuses Status { get; set; } 
        public string SyncSeconds { get; set; } 
        public string Delay { get; set; } 
        public string Compatibility { get; set; } 
        public string Speed { get; set; } 
        public string Rx { get; set; } 
        public string VlanId { get; set; } 
        public string VlanPriority { get; set; } 
        public string TcMode { get; set; }

        /// <summary>
        /// Default Constructor
        /// </summary>
        public EthernetHsc()
        {
            // Every new instance overwrites the shared delimiter, which changes the output of all
            // existing instances too.
            EthernetHsc.Delimiter = ",";
        }

        //static creator
        public static string Delimiter
        {
            // The getter is private, so only this class reads the current separator.
            private get;
            set;
        }

        /// <summary>
        /// Generate file header string text
        /// </summary>
        /// <param name="delimiter"></param>
        /// <returns></returns>
        public static string GenerateHeader(string delimiter = ",")
        {
            // The delimiter set here stays in effect for later ToString calls on every instance.
            Delimiter = delimiter;

            var sb = new StringBuilder();

            // The column order must match the Append order in ToString. Each column, including the
            // last, is followed by a delimiter before the newline, so the rows have a trailing
            // separator.
            sb.Append("Device Name").Append(Delimiter)
                .Append("IP Address").Append(Delimiter)
                .Append("IPv6 Address").Append(Delimiter)
                .Append("Synchronization Status").Append(Delimiter)
                .Append("Acquisition Seconds").Append(Delimiter)
                .Append("Delay [us]").Append(Delimiter)
                .Append("Compatibility").Append(Delimiter)
                .Append("Ethernet Speed [Mbps]").Append(Delimiter)
                .Append("Ethernet Rx rate [Mbps]").Append(Delimiter)
                .Append("VLAN ID").Append(Delimiter)
                .Append("VLAN Priority").Append(Delimiter)
                .Append("TC Mode").Append(Delimiter)
                .Append(Environment.NewLine);

            return sb.ToString();
        }

        /// <summary>
        /// Returns a string conversion of this line item (comma delimited).
        /// </summary>
        /// <returns>string</returns>
        public override string ToString()
        {
            // Status is written as the converter's text rather than as the raw enum value; null is
            // passed for the converter's target type, parameter and culture.
            var converter = new HssEthernetSyncStatesConvertor();
            StringBuilder sb = new StringBuilder();

            // Null string properties are appended as nothing, so the column still appears, just
            // empty.
            sb.Append(Name).Append(Delimiter)
                .Append(Ip).Append(Delimiter)
                .Append(Ipv6).Append(Delimiter)
                .Append(converter.Convert(Status, null, null, null)).Append(Delimiter)
                .Append(SyncSeconds).Append(Delimiter)
                .Append(Delay).Append(Delimiter)
                .Append(Compatibility).Append(Delimiter)
                .Append(Speed).Append(Delimiter)
                .Append(Rx).Append(Delimiter)
                .Append(VlanId).Append(Delimiter)
                .Append(VlanPriority).Append(Delimiter)
                .Append(TcMode).Append(Delimiter)
                .Append(Environment.NewLine);

            return sb.ToString();
        }

        /// <summary>
        /// The properties are plain auto-properties and raise no change events themselves, so one
        /// NotifyOfPropertiesChange call after all the copies informs the bindings. A null source
        /// throws NullReferenceException at the first read.
        /// </summary>
        public void UpdateInternalData(IEthernetHsc tempEhsc)
        {
            Name = tempEhsc.Name;
            Ip = tempEhsc.Ip;
            Ipv6 = tempEhsc.Ipv6;
            Status = tempEhsc.Status;
            SyncSeconds = tempEhsc.SyncSeconds;
            Delay = tempEhsc.Delay;
            Compatibility = tempEhsc.Compatibility;
            Speed = tempEhsc.Speed;
            Rx = tempEhsc.Rx;
            VlanId = tempEhsc.VlanId;
            VlanPriority = tempEhsc.VlanPriority;
            TcMode = tempEhsc.TcMode;

            NotifyOfPropertiesChange();
        }

        public string ToRawString(string delimeter = "\t")
        {
            // ToRawString changes the shared delimiter for every instance, not just this one,
            // before formatting.
            EthernetHsc.Delimiter= delimeter;
            return ToString();
        }
       
    }
}
