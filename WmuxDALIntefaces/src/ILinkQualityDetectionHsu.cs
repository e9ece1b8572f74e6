/*
 * Holds an enable flag and current and base uplink and downlink values as doubles.
 */
namespace WmuxDALIntefaces
{
	public interface ILinkQualityDetectionHsu
	{
		bool IsEnabled{get; set; }
		double CurrentUplink{get; set;}
		double CurrentDownlink{get; set; }

		double BaseUplink{get; set; }
		double BaseDownlink{get; set; }
	}
}
