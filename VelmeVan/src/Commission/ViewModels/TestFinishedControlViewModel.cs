/*
 * Exposes the capacity figures and frequency shown once a test has finished.
 */
using LogoFX.ViewModels;
 
 

namespace VelmeVan.Commission.ViewModels
{
    public class TestFinishedControlViewModel:ObjectViewModel
    {
        public double UpLinkCapacity { get; set; }
        public double DownlinkCapacity { get; set; }
        /// <summary>
        /// Computed on each read, e.g. uplink 10 plus downlink 40 gives 50, and raises no change
        /// notification.
        /// </summary>
        public double AggregatedCapacity { get { return DownlinkCapacity + UpLinkCapacity; } }
        public int OptimalAggValue { get; set; }
        public string CurrentFrequency { get; set; }
 
    }
}
