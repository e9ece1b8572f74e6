/*
 * Singleton, disposable service that returns the current position as a System.Device.Location
 * GeoCoordinate.
 */
using System;
using System.Device.Location;

namespace WmuxDALIntefaces.Interfaces.Fta
{
    public interface IFtaGpsLocationService : ISingletoneService, IDisposable
    {
        GeoCoordinate GetCurrentGeoLocation();
    }
}
