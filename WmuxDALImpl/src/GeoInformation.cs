/*
 * Keeps a device's geographic data in serializable models that announce changes, and adds helpers
 * that compare device coordinates. In GeoInformation, each setter stores its field and then raises
 * a property-change notification through the Model base. The data-contract attributes let
 * DataContract serializers write and read the same objects. BtsGeoInformation adds an azimuth and
 * an angle, and is registered as a known type so it can be carried where a GeoInformation is
 * declared. The extension methods read coordinates through IDevice.GeoInformation, while
 * SpectrumGlobalStorage is a separate group of display flags serialized through its private
 * fields.
 */
using System;
using System.Linq.Expressions;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

// ReSharper disable once CheckNamespace
namespace WmuxDALImpl
{
    /// <summary>
    /// The KnownType entries let the serializer accept a BtsGeoInformation in a member declared as
    /// GeoInformation, and also accept GpsStates values. The empty Namespace keeps the contract
    /// unqualified.
    /// </summary>
    [DataContract(Name = "GeoInformation", Namespace = "")]
    [KnownType(typeof (BtsGeoInformation))]
    [KnownType(typeof (GpsStates))]
    public class GeoInformation : Model, IGeoInformation
    {
        private double _deviceLatitude = 0.0;
        private double _deviceLongitude = 0.0;
        private double _deviceAltitude = 0.0;
        private double _baseLatitude = 0.0;
        private double _baseLongitude = 0.0;
        /// <summary>
        /// Starts as the enum default but is replaced by StatusNoFix in the constructor.
        /// </summary>
        private GpsStates _gpsState;
        private int _numOfSatellites;
        private string _gpsTime;
        private int _bsaAzimuth = 0;
        [DataMember]
        public double DeviceLatitude
        {
            get { return _deviceLatitude; }
            set
            {
                _deviceLatitude = value;
                // Raised on every assignment, even when the new value equals the old one; the same
                // holds for every setter here except BsaAzimuth.
                OnPropertyChanged(() => DeviceLatitude);
            }
        }
        [DataMember]
        public double DeviceLongitude
        {
            get { return _deviceLongitude; }
            set
            {
                _deviceLongitude = value;
                OnPropertyChanged(() => DeviceLongitude);
            }
        }
        [DataMember]
        public double DeviceAltitude
        {
            get { return _deviceAltitude; }
            set
            {
                _deviceAltitude = value;
                OnPropertyChanged(() => DeviceAltitude);
            }
        }
        [DataMember]
        public double BaseLatitude
        {
            get { return _baseLatitude; }
            set
            {
                _baseLatitude = value;
                OnPropertyChanged(() => BaseLatitude);
            }
        }
        [DataMember]
        public double BaseLongitude
        {
            get { return _baseLongitude; }
            set
            {
                _baseLongitude = value;
                OnPropertyChanged(() => BaseLongitude);
            }
        }
        [DataMember]
        public GpsStates GpsState
        {
            get { return _gpsState; }
            set
            {
                _gpsState = value;
                OnPropertyChanged(() => GpsState);
            }
        }
        [DataMember]
        public string GpsTime
        {
            get { return _gpsTime; }
            set { _gpsTime = value;
                OnPropertyChanged(() => GpsTime);
            }
        }
        [DataMember]
        public int NumOfSatellites
        {
            get {return _numOfSatellites; }
            set {_numOfSatellites = value;
                OnPropertyChanged(() => NumOfSatellites);
            }
        }
        [DataMember]
        public int BsaAzimuth
        {
            get { return _bsaAzimuth; }
            set
            {
                // Only this setter skips repeated values, so setting 90 twice raises a single
                // notification.
                if (_bsaAzimuth == value)
                {
                    return;
                }
                _bsaAzimuth = value;
                OnPropertyChanged(() => BsaAzimuth);
            }
        }
        public GeoInformation():base()
        {
            // Assigned through the property, so a new instance raises one GpsState notification
            // during construction and starts with no fix.
            GpsState = GpsStates.StatusNoFix;
        }
        
        /// <summary>
        /// Builds the copy through the public setters, so the new object raises its own
        /// notifications while being filled. The numbers are copied by value, and GpsTime shares
        /// the same immutable string. The result is always a plain GeoInformation, so Azimuth and
        /// CenteralAngle are not carried over from a BtsGeoInformation.
        /// </summary>
        public IGeoInformation Clone()
        {
            return new GeoInformation()
            {
                DeviceLatitude = DeviceLatitude,
                DeviceLongitude = DeviceLongitude,
                DeviceAltitude = DeviceAltitude,
                BaseLatitude = BaseLatitude,
                BaseLongitude = BaseLongitude,
                GpsState = GpsState,
                GpsTime = GpsTime,
                NumOfSatellites = NumOfSatellites,
                BsaAzimuth = BsaAzimuth,
            };
           
        }
    }
    /// <summary>
    /// Inherits every data member of GeoInformation and adds two integer members to the same
    /// contract.
    /// </summary>
    [DataContract(Name = "BtsGeoInformation", Namespace = "")]
    public class BtsGeoInformation : GeoInformation, IBtsGeoInformation 
    {
        private int _azimuth;
        private int _centeralAngle;
        [DataMember]
        public int Azimuth
        {
            get { return _azimuth; }
            set
            {
                _azimuth = value;
                OnPropertyChanged(() => Azimuth);
            }
        }
        [DataMember]
        public int CenteralAngle
        {
            get { return _centeralAngle; }
            set
            {
                _centeralAngle = value;
                OnPropertyChanged(() => CenteralAngle);
            }
        }
    }
    public static class GeoExtentionMethods
    {

        /// <summary>
        /// Compares only the device latitude and longitude, with exact equality. Altitude and base
        /// coordinates are ignored, and both devices must have a non-null GeoInformation.
        /// </summary>
        public static bool IsSameGeoCoordinates(this IDevice device1, IDevice device2)
        {
            return device1.GeoInformation.DeviceLatitude.Equals(device2.GeoInformation.DeviceLatitude) 
                && device1.GeoInformation.DeviceLongitude.Equals(device2.GeoInformation.DeviceLongitude);
        }
        public static bool IsZeroGeoCoordinates(this IDevice device)
        {
            // The integer 0 is widened to double, so only exact zeros match; for example, latitude
            // 0.0 with longitude 0.000001 gives false.
            return device.GeoInformation.DeviceLatitude.Equals(0) 
                && device.GeoInformation.DeviceLongitude.Equals(0);
        }
        public static bool IsDefaultGeoCoordinates(this IDevice device)
        {
            // Matches only this exact pair of values, so a coordinate that differs from either
            // literal in its last digit returns false.
            return device.GeoInformation.DeviceLatitude.Equals(51.47885)
                   && device.GeoInformation.DeviceLongitude.Equals(0.0106);
        }
        

    }
    /// <summary>
    /// The data members are the private fields, so the attribute names form the serialized keys.
    /// For example, _showAvg is written as "ShowAverage", and renaming a field leaves stored data
    /// readable while changing a Name breaks it.
    /// </summary>
    [DataContract]
    public class SpectrumGlobalStorage:ISpectrumGlobalStorage 
    {
        [DataMember(Name = "ShowMax")]
        private bool _showMax;
        [DataMember(Name = "ShowAverage")]
        private bool _showAvg;
        [DataMember(Name = "ShowCbw")]
        private bool _showCbw;
        [DataMember(Name = "ShowPoints")]
        private bool _showPoints;
        [DataMember(Name = "ShowDfs")]
        private bool _showDfs;
        
        /// <summary>
        /// Plain pass-through properties: unlike the geographic models, they raise no change
        /// notifications.
        /// </summary>
        public bool ShowMax
        {
            get { return _showMax; }
            set { _showMax = value; }
        }
        public bool ShowAverage
        {
            get { return _showAvg; }
            set { _showAvg = value; }
        }
        public bool ShowCbw
        {
            get { return _showCbw; }
            set { _showCbw = value; }
        }
        public bool ShowPoints
        {
            get { return _showPoints; }
            set { _showPoints = value; }
        }
        public bool ShowDfs
        {
            get { return _showDfs; }
            set { _showDfs = value; }
        }
    }
}
