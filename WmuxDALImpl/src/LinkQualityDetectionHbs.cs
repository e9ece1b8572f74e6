/*
 * Holds link quality detection settings and current readings as plain auto-properties that raise
 * no change notifications. Clone copies all ten values into a new instance. All of them are value
 * types, so the copy shares nothing with the original, and a later edit to one never shows in the
 * other.
 */
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class LinkQualityDetectionHbs : Model, ILinkQualityDetectionHbs
    {

        public bool IsSupported { get; set; }

        public bool IsEnabled { get; set; }

        public int DetectionTime { get; set; }

        public int DetectionThreshold { get; set; }

        public int CurrentQualityDl { get; set; }

        public int CurrentQualityUl { get; set; }

        public int AlarmThresholdDl { get; set; }

        public int AlarmThresholdUl { get; set; }

        public int AlarmClearThresholdDl { get; set; }

        public int AlarmClearThresholdUl { get; set; }

        public ILinkQualityDetectionHbs Clone()
        {
            return new LinkQualityDetectionHbs
                {
                    IsSupported = IsSupported,
                    IsEnabled = IsEnabled,
                    DetectionTime = DetectionTime,
                    DetectionThreshold = DetectionThreshold,
                    CurrentQualityDl = CurrentQualityDl,
                    CurrentQualityUl = CurrentQualityUl,
                    AlarmThresholdDl = AlarmThresholdDl,
                    AlarmThresholdUl = AlarmThresholdUl,
                    AlarmClearThresholdDl = AlarmClearThresholdDl,
                    AlarmClearThresholdUl = AlarmClearThresholdUl
                };
        }
    }
}
