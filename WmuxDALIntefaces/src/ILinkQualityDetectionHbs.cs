/*
 * Models link quality detection with writable fields: support and enable flags, detection time and
 * threshold, current quality per direction, and separate alarm and alarm-clear thresholds for
 * downlink and uplink.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
	public interface ILinkQualityDetectionHbs : IModel, System.ComponentModel.INotifyPropertyChanged, IHaveId<int>, IClonable<ILinkQualityDetectionHbs>
	{
		bool IsSupported{get; set; }
		bool IsEnabled{get; set; }
		int DetectionTime{get; set; }
		int DetectionThreshold{get; set; }

		int CurrentQualityDl{get; set; }
		int CurrentQualityUl{get; set; }

		int AlarmThresholdDl{get; set; }
		int AlarmThresholdUl{get; set; }
		int AlarmClearThresholdDl{get; set; }
		int AlarmClearThresholdUl{get; set; }
	}
}
