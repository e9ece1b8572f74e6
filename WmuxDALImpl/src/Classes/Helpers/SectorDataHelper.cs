/*
 * Assigns geo coordinates to a BTS sector and its CPEs using the GeoInformationDataStorage in the
 * runtime settings. Its outer key is the BTS serial number or, failing that, the BTS IP address,
 * and its inner entries are matched by device name and serial. A device found there takes the
 * stored coordinates; otherwise a BTS gets fixed defaults and a storage entry, while a CPE gets a
 * computed spot around the BTS. CalcCpeDefaultLocation clamps that spot and sends it to the CPE
 * and, for a linked CPE, to the BTS through attribute data and set requests, or saves it into the
 * storage when the BTS lacks geo support.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Helpers
{
    /// <summary>
    /// Auxiliary helper that support manipulations with geo data.
    /// </summary>
    internal class SectorDataHelper
    {
        private IRuntimeSettings m_settings;
        private IBtsSector _bts;
        /// <summary>
        /// Its count sets the angular step between CPEs and bounds the number of placement attempts
        /// in CalcCpeDefaultLocation.
        /// </summary>
        private readonly IList<ICpeRemote> _cpes;


        /// <summary>
        /// Initializes a new instance of the <see cref="SectorDataHelper"/> class.
        /// </summary>
        /// <param name="bts">The BTS.</param>
        /// <param name="cpes">Collection of CPEs in the sector.</param>
        public SectorDataHelper(IBtsSector bts, IList<ICpeRemote> cpes)        
        {
            _bts = bts;
            _cpes = cpes;

            // Resolved through the Caliburn.Micro IoC container, so the storage comes from the
            // registered IRuntimeSettings instance rather than from the caller.
            m_settings = IoC.Get<IRuntimeSettings>();
        }

        /// <summary>
        /// HBS end/or CPE geo information calc calculates from existing data or using defaults or from DB 
        /// </summary>
        /// <param name="device">Checked device can be con be either CPE or HBS</param>
        internal void BackwardsGeoInformation(IDevice device)
        {
            GeoInformationStorageKey deviceStorageKey = new GeoInformationStorageKey() { Name = device.Name, Serial = device.Product.SerialNumber };
            
            string firstStorageKeyValue = string.Empty;
            // Outer key preference is the BTS serial first, then the BTS IP address; the same
            // lookup is repeated in CalcCpeDefaultLocation.
            if (m_settings.GeoInformationDataStorage.ContainsKey(_bts.Product.SerialNumber))
            {
                firstStorageKeyValue = _bts.Product.SerialNumber;
            }
            else if (m_settings.GeoInformationDataStorage.ContainsKey(_bts.IpParams.IPAddress))
            {
                firstStorageKeyValue = _bts.IpParams.IPAddress;
            }

            // if storage not empty - take some geo data from it
            if (m_settings.GeoInformationDataStorage.ContainsKey(firstStorageKeyValue) &&
                m_settings.GeoInformationDataStorage[firstStorageKeyValue].Any(item => deviceStorageKey.IsKeyTheSame(item.Key)))
            {
                IGeoInformation memberGeoData = m_settings.GeoInformationDataStorage[firstStorageKeyValue].First(item => deviceStorageKey.IsKeyTheSame(item.Key)).Value;
                device.GeoInformation.DeviceLatitude = memberGeoData.DeviceLatitude;
                device.GeoInformation.DeviceLongitude = memberGeoData.DeviceLongitude;

                // && binds tighter than ||, so this is true for zero coordinates on any device, or
                // for default coordinates on a non-BTS device; a BTS with stored default
                // coordinates keeps them.
                if (device.IsZeroGeoCoordinates() || device.IsDefaultGeoCoordinates() && !(device is IBts))
                {
                    if (device is IBts)
                    {
                        device.GeoInformation.DeviceLatitude = 51.47885;
                        device.GeoInformation.DeviceLongitude = 0.0106;
                        device.GeoInformation.BaseLatitude = 51.47885;
                        device.GeoInformation.BaseLongitude = 0.0106;
                    }
                    else if (device is ICpeRemote)
                    {
                        CalcCpeDefaultLocation(device as ICpeRemote);
                    }
                }

                // For a BTS the stored angle, azimuth and base coordinates also replace the
                // current ones, including base values just set to the fallback above.
                if (device is IBts)
                {
                    IBtsGeoInformation memberBtsGeoData = memberGeoData as IBtsGeoInformation;
                    IBtsGeoInformation deviceBtsGeoInfo = device.GeoInformation as IBtsGeoInformation;
                    if (memberBtsGeoData != null && deviceBtsGeoInfo != null)
                    {
                        deviceBtsGeoInfo.CenteralAngle = memberBtsGeoData.CenteralAngle;
                        deviceBtsGeoInfo.Azimuth = memberBtsGeoData.Azimuth;
                        deviceBtsGeoInfo.BaseLatitude = memberBtsGeoData.BaseLatitude;
                        deviceBtsGeoInfo.BaseLongitude = memberBtsGeoData.BaseLongitude;
                    }
                }
            }
            else
            {
                if (device is IBts)
                {
                    IBtsGeoInformation bts = device.GeoInformation as IBtsGeoInformation;
                    if (bts != null)
                    {
                        // Through the division by 10 in CalcCpeDefaultLocation, this spreads CPEs
                        // over 90 degrees starting at the azimuth.
                        bts.CenteralAngle = 900;
                        bts.DeviceLatitude = 51.47885;
                        bts.DeviceLongitude = 0.0106;
                        bts.BaseLatitude = 51.47885;
                        bts.BaseLongitude = 0.0106; 
                    }
                    // The entry is created under the BTS serial, never the IP, and holds the
                    // sector BTS's own geo object; CalcCpeDefaultLocation stores CPE positions
                    // only when such an outer entry exists.
                    if (!m_settings.GeoInformationDataStorage.ContainsKey(firstStorageKeyValue))
                    {
                        m_settings.GeoInformationDataStorage.Add(_bts.Product.SerialNumber, new Dictionary<GeoInformationStorageKey, IGeoInformation>());
                        GeoInformationStorageKey btsStorageKey = new GeoInformationStorageKey() { Name = _bts.Name, Serial = _bts.Product.SerialNumber };
                        m_settings.GeoInformationDataStorage[_bts.Product.SerialNumber].Add(btsStorageKey, _bts.GeoInformation);
                    }
                }
                else
                {
                    CalcCpeDefaultLocation(device as ICpeRemote);
                }
            }

        }

        /// <summary>
        /// Default CPE location calc using its HBS coordinates and offset angles
        /// </summary>
        /// <param name="cpe">Checked CPE</param>
        internal void CalcCpeDefaultLocation(ICpeRemote cpe)
        {
            IBtsGeoInformation hbsGeoInfo = (_bts.GeoInformation as IBtsGeoInformation);

            if (hbsGeoInfo == null)
            {
                ErrorLogger.addToLog("No geo information for HBS is found", "", LogLevel.Error);
                return;
            }

            // Tries successive offset indices until no other CPE shares this CPE's coordinates,
            // stopping after _cpes.Count attempts, after which the last position is kept.
            int offsetIndex = 0;
            do
            {
                double rangle = 0;
                //check if more than one CPE in list to avoid zero division exception
                if (_cpes.Count > 1)
                {
                    // The angle in degrees is CenteralAngle/10/(count-1)*index + Azimuth,
                    // converted to radians. Example: CenteralAngle 900, Azimuth 0 and four CPEs
                    // give 0, 30, 60 and 90 degrees, and index 1 puts the CPE at BTS latitude +
                    // 0.5 and longitude + 0.86603. With one CPE the angle stays 0, giving latitude
                    // + 0 and longitude + 1.
                    rangle = (hbsGeoInfo.CenteralAngle / 10 / (_cpes.Count - 1) * offsetIndex + hbsGeoInfo.Azimuth) * Math.PI / 180;
                } 
                cpe.GeoInformation.DeviceLatitude = Math.Round((Math.Sin(rangle)) + hbsGeoInfo.DeviceLatitude, 5);
                cpe.GeoInformation.DeviceLongitude = Math.Round((Math.Cos(rangle)) + hbsGeoInfo.DeviceLongitude, 5);
                offsetIndex++;
            } while (offsetIndex < _cpes.Count && _cpes.Any(c => c.IsSameGeoCoordinates(cpe) && !c.Equals(cpe)));

            // The offset of up to 1 can carry a value past the limits, e.g. a BTS latitude of 88.5
            // plus 0.9 gives 89.4, which becomes 89.
            RangeValidation(cpe);

            //Set data to real device
            if (cpe.Support.GeoInformationSupported)
            {
                // Invariant culture keeps a dot as the decimal separator whatever the machine
                // locale, giving text such as "12.50000,-3.25000".
                cpe.SetAttributeData(MibAttributes.GeoLocation, string.Format(CultureInfo.InvariantCulture, "{0:0.00000},{1:0.00000}", cpe.GeoInformation.DeviceLatitude, cpe.GeoInformation.DeviceLongitude));
                cpe.SetDataRequest(BLConsts.eMPBLInterrupts.SET_DEVICE_GEO_LOCATION);
            }
            if (_bts.Support.GeoInformationSupported)
            {
                if (CheckLinkState(cpe))
                {
                    _bts.SetAttributeData(MibAttributes.CpeGeoLocationInBts, string.Format(CultureInfo.InvariantCulture, "{0:0.00000},{1:0.00000}", cpe.GeoInformation.DeviceLatitude, cpe.GeoInformation.DeviceLongitude), cpe.CpeId);
                    _bts.SetDataRequest(BLConsts.eMPBLInterrupts.SET_REMOTE_DEVICE_GEO_LOCATION);
                }
            }
            else
            {
                // Without BTS geo support, the position is kept only in the local storage,
                // replacing or adding the CPE's inner entry.
                GeoInformationStorageKey cpeStorageKey = new GeoInformationStorageKey() { Name = cpe.Name, Serial = cpe.Product.SerialNumber };
                string firstStorageKeyValue = string.Empty;
                if (m_settings.GeoInformationDataStorage.ContainsKey(_bts.Product.SerialNumber))
                {
                    firstStorageKeyValue = _bts.Product.SerialNumber;
                }
                else if (m_settings.GeoInformationDataStorage.ContainsKey(_bts.IpParams.IPAddress))
                {
                    firstStorageKeyValue = _bts.IpParams.IPAddress;
                }
                // No entry for either BTS serial or IP yet (the BTS's own location makes it):
                // the storage is left unchanged.
                if (!m_settings.GeoInformationDataStorage.ContainsKey(firstStorageKeyValue))
                {
                    return;
                }
                if (m_settings.GeoInformationDataStorage[firstStorageKeyValue].Any(item => cpeStorageKey.IsKeyTheSame(item.Key)))
                {
                    KeyValuePair<GeoInformationStorageKey, IGeoInformation> memberDataStorageItem = m_settings.GeoInformationDataStorage[firstStorageKeyValue].First(item => cpeStorageKey.IsKeyTheSame(item.Key));
                    // Reuses the key already stored, so the matched entry is replaced instead of a
                    // second one being added under cpeStorageKey.
                    m_settings.GeoInformationDataStorage[firstStorageKeyValue][memberDataStorageItem.Key] = cpe.GeoInformation;
                }
                else
                {
                    m_settings.GeoInformationDataStorage[firstStorageKeyValue].Add(cpeStorageKey, cpe.GeoInformation);
                }
            }
        }

        /// <summary>
        /// NOT_REGISTERED and CLOSED CPEs never get their location sent to the BTS; with dynamic
        /// bandwidth allocation, BOOT is excluded as well.
        /// </summary>
        private bool CheckLinkState(ICpeRemote cpe)
        {
            if (_bts.Support.DynamicBandwidthAllocation)
                return cpe.LinkState != BLConsts.eCpeStates.NOT_REGISTERED
                    && cpe.LinkState != BLConsts.eCpeStates.CLOSED
                    && cpe.LinkState != BLConsts.eCpeStates.BOOT;
            
            return cpe.LinkState != BLConsts.eCpeStates.NOT_REGISTERED
                    && cpe.LinkState != BLConsts.eCpeStates.CLOSED;
        }




        /// <summary>
        /// Clamps each coordinate in place; values already inside the limits are left unchanged.
        /// </summary>
        private static void RangeValidation(ICpeRemote cpe)
        {
            // Latitude max value limit =89
            if (cpe.GeoInformation.DeviceLatitude > 89)
            {
                cpe.GeoInformation.DeviceLatitude = 89;
            }

            // Latitude min value limit =-89
            if (cpe.GeoInformation.DeviceLatitude < -89)
            {
                cpe.GeoInformation.DeviceLatitude = -89;
            }

            // Longitude max value limit =180
            if (cpe.GeoInformation.DeviceLongitude > 180)
            {
                cpe.GeoInformation.DeviceLongitude = 180;
            }

            // Longitude min value limit =-180
            if (cpe.GeoInformation.DeviceLongitude < -180)
            {
                cpe.GeoInformation.DeviceLongitude = -180;
            }
        }




    }
}
