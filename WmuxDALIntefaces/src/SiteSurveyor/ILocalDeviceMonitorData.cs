/*
 * One monitor sample from the local device: BTS side flag, sector, band, channel width, ratio,
 * link state, settable GPS position and state, and separate local and remote site data.
 */
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Fta.Data;

namespace WmuxDALIntefaces.SiteSurveyor
{
  public interface ILocalDeviceMonitorData
  {
    bool IsBtsLocal { get; }
    string SectorId { get; }
    /// <summary>
    /// Frequency is text here, unlike the double in commissioning orders and the int in channel
    /// data, so matching across them needs conversion.
    /// </summary>
    string Frequency { get; }
    string BandDescription { get; }
    string ChannelBw { get; }
    int CurrentRatio { get; }
    eBtsStates LinkState { get; }
    double Latitude { get; set; }
    double Longitude { get; set; }
    double Altitude { get; set; }
    GpsStates GpsState { get; set; }

    ISiteMonitorData LocalData { get; }
    ISiteMonitorData RemoteData { get; }
  }
}
