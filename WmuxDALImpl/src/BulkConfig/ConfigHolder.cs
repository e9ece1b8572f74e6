/*
 * Holds the values read from a bulk configuration file as one string property per setting;
 * device-specific subclasses add more settings.
 */
using System.Linq;

namespace WmuxDALImpl.BulkConfig
{
    public class ConfigHolder
    {
        internal const string Unset = "UnsetValue";

		public string Location { get; set; }
		public string RadioName { get; set; }
		public string IpAddress { get; set; }
		public string SubnetMask { get; set; }
		public string DefaultGateway { get; set; }
		public string Frequency { get; set; }
		public string ChannelBandwidth { get; set; }
		public string TxPower { get; set; }
		public string TrapDestination { get; set; }
		public string NtpServer { get; set; }
		public string SnmpVersion { get; set; }
		public string SnmpUser { get; set; }
		public string SnmpPassword { get; set; }
		public string TrapUser { get; set; }
		public string TrapPassword { get; set; }
		public string ManagementVLAN { get; set; }
		public string ManagementVLANPriority { get; set; }
        public string WiFiPowerMode { get; set; }
		public string TrapPort { get; set; }
		public string TrapVersion { get; set; }
        /// <summary>
        /// Uses the runtime type, so subclass properties are also preset to UnsetValue. The
        /// deserializer overwrites only elements present in the file, and CreateSetData drops
        /// properties still equal to Unset.
        /// </summary>
        protected ConfigHolder()
        {

            var props = GetType().GetProperties().ToList();
            foreach (var prop in props)
            {
                prop.SetValue(this, Unset, null);
            }
        }
	}
}
