/*
 * Commissioning result: downlink and uplink throughput, local and remote RSS, a text summary and a
 * settable list of raw monitor samples.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces.SiteSurveyor
{
  public interface ICommissionOutputData
  {
    double TputDown { get; }
    double TputUp { get; }
    int RssLocal { get; }
    int RssRemote { get; }
    string TextData { get; }
    List<ILocalDeviceMonitorData> MonitoRawData { get; set; }
  }
}
