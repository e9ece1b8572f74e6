using System.Device.Location;
using WmuxDALIntefaces.Interfaces.Fta;

namespace VelmeVan.Common
{
    /// <summary>
    /// The field tool's position (IFtaGpsLocationService): the Windows location service through a
    /// GeoCoordinateWatcher started on creation. Until it has a fix the position is (0, 0), which the
    /// map and the search read as "no position".
    /// </summary>
    public class FtaGpsLocationService : IFtaGpsLocationService
    {
        private GeoCoordinateWatcher _watcher;

        public FtaGpsLocationService()
        {
            _watcher = new GeoCoordinateWatcher(GeoPositionAccuracy.High);
            _watcher.TryStart(true, System.TimeSpan.Zero);
        }

        public GeoCoordinate GetCurrentGeoLocation()
        {
            var location = _watcher == null ? null : _watcher.Position.Location;
            if (location == null || location.IsUnknown)
            {
                return new GeoCoordinate(0, 0);
            }
            return location;
        }

        public void Dispose()
        {
            if (_watcher != null)
            {
                _watcher.Stop();
                _watcher.Dispose();
                _watcher = null;
            }
        }
    }
}
