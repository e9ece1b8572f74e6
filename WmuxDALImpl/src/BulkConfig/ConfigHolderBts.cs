/*
 * Adds the base-station-only settings to the shared configuration holder, each starting as
 * UnsetValue.
 */
namespace WmuxDALImpl.BulkConfig
{
    public class ConfigHolderBts : ConfigHolder
    {
		public string ActivateBase { get; set; }
		public string LinkID { get; set; }
		public string GPSSync { get; set; }
		public string HssState { get; set; }
		public string QoSMode { get; set; }
		public string QoSVlanGroup { get; set; }
		public string QoSDiffGroup { get; set; }
	}
}
