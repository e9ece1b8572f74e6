/*
 * Read-only GPS position with a nullable altitude and a status.
 */
namespace WmuxDALIntefaces.SiteSurveyor
{
  public interface IWin8GpsDevice
  {
    double Latitude { get; }
    double Longitude { get; }
    double? Altitude { get; }

    Win8GpsStatuses GpsStatus { get; }
  }

  /// <summary>
  /// Ready has value 0, so default(Win8GpsStatuses) is Ready, not Unknown.
  /// </summary>
  public enum Win8GpsStatuses
  {
    Ready,
    Initializing,
    NoData,
    Disabled,
    NotInitialized,
    NotAvailable,
    GPS_STATUS_NOT_CONNECTED,
    GPS_STATUS_OK,
    Unknown,
  }

}
