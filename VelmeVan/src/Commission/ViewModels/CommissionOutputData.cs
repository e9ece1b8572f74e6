/*
 * Holds the outputs of one commission run: downlink and uplink throughput, local and remote Rss
 * values, free text and raw monitor samples.
 */
using System.Collections.Generic;
using WmuxDALIntefaces.SiteSurveyor;
 

namespace VelmeVan.Commission.ViewModels
{
    internal class CommissionOutputData : ICommissionOutputData
    {
       public double TputDown { get; set; }
        public double TputUp { get; set; }
        public int RssLocal { get; set; }
        public int RssRemote { get; set; }
        public string TextData { get; set; }
        public List<ILocalDeviceMonitorData> MonitoRawData { get; set; }

        public CommissionOutputData()
        {
            // The list starts empty, not null, so samples can be added straight away.
            MonitoRawData = new List<ILocalDeviceMonitorData>();
        }
    }
}
