/*
 * Singleton, disposable map service contract with three commands (locate by latitude and
 * longitude, enable the map view, reset selected devices), three events and a settable
 * MapViewReady flag.
 */
using System;
using WmuxDALIntefaces;

namespace PelveTro.Extensions
{
    public interface IMapService : ISingletoneService, IDisposable
    {
        event Action<double, double> LocateOnMapChanged;
        event Action<bool> MapViewEnableChanged;
        event Action<bool> ResetDevicesRequired;

        void LocateOnMap(double latitude, double longitude);
        void EnableMapView();
        void ResetSelectedDevices();

        bool MapViewReady { get; set; }
    }
}
