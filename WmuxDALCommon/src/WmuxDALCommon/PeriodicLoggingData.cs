/*
 * Plain data holders: KpiData keeps three last-hour KPI integers that start at zero, and
 * PeriodicLoggingData keeps an IP string, an inventory map from name to value and a configuration
 * map from key to a list of values.
 */
using System.Collections.Generic;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALCommon
{
    public class KpiData : IKpiData
    {
        public int LastHourAvailabilityPrecent { get; set; }
        public int LastHourQualityPrecent { get; set; }
        public int LastHourIntegrity { get; set; }

        public KpiData()
        {
            LastHourAvailabilityPrecent = 0;
            LastHourQualityPrecent = 0;
            LastHourIntegrity = 0;
        }
    }

    public class PeriodicLoggingData : IPeriodicLoggingData
    {
        public string Ip { get; set; }
        public Dictionary<string, string> SnmpInventory { get; set; }
        public Dictionary<string, List<string>> Configuration{  get; set; }


        /// <summary>
        /// Starts with empty maps and an empty IP, so callers can add entries without null checks.
        /// </summary>
        public PeriodicLoggingData()
        {
            SnmpInventory = new Dictionary<string, string>();
            Configuration = new Dictionary<string, List<string>>();
            Ip = string.Empty;
        }
    }
}
