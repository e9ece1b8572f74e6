/*
 * Adds the CPE-only QoS settings to the shared configuration holder.
 */
namespace WmuxDALImpl.BulkConfig
{
    public class ConfigHolderCpe : ConfigHolder
    {
		public string QoSState { get; set; }
		public string QoSWeightUp { get; set; }
		public string QoSWeightDown { get; set; }
		public string QoSStrictUp { get; set; }
		public string QoSStrictDown { get; set; }
	}
}
