/*
 * Reads GPS values from a dictionary of SNMP variables, keyed by attribute name plus "0", into a
 * GeoInformation object. ParceGpsData sets the GPS state first, and copies position, time and
 * satellite count only while that state shows a fix. The TryExtract helpers share one pattern: the
 * out value starts at its type's default, and true is returned only when the key exists and its
 * text parses. An entry that is present but fails is logged, and a missing key returns false
 * without logging.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Helpers
{
    internal class GpsDataParseHelper
    {
        #region Gps data parsing functions

        internal static void ParceGpsData(Dictionary<string, SNMPVariable> results, GeoInformation geoInformation)
        {
            int val;

            if (TryExtractIntVal(results, MibAttributes.GpsState + "0", out val))
            {
                // If the state entry is missing or does not parse, the check below uses whatever
                // state geoInformation already held.
                geoInformation.GpsState = (GpsStates)val;
            }

            // Fields are written only in these four states. In any other state the earlier
            // position, time and count are left as they were.
            if (geoInformation.GpsState == GpsStates.Acquired2D ||
                geoInformation.GpsState == GpsStates.Acquired3D ||
                geoInformation.GpsState == GpsStates.Rtk ||
                geoInformation.GpsState == GpsStates.DeadReckoning)
            {
                double longVal;

                // The same variable carries longitude, latitude and altitude in turn, and each
                // field is written only when its own entry parses.
                if (TryExtractDoubleVal(results, MibAttributes.GpsLongitude + "0", out longVal))
                {
                    geoInformation.DeviceLongitude = longVal;
                }

                if (TryExtractDoubleVal(results, MibAttributes.GpsLatitude + "0", out longVal))
                {
                    geoInformation.DeviceLatitude = longVal;
                }

                if (TryExtractDoubleVal(results, MibAttributes.GpsAltitude + "0", out longVal))
                {
                    geoInformation.DeviceAltitude = longVal;
                }
                
                string strVal;

                if (TryExtractStringVal(results, MibAttributes.GpsTime + "0", out strVal))
                {
                    // Only the text before the first '.' is parsed as HHmmss, so "123456.00" gives
                    // "12:34:56". Text that does not parse leaves time at its default, giving
                    // "00:00:00".
                    var strArr = strVal.Split('.');
                    if (0 != strArr.Length)
                    {
                        DateTime time;
                        DateTime.TryParseExact(strArr[0], @"HHmmss", null, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out time);

                        geoInformation.GpsTime = time.TimeOfDay.ToString();
                    }
                    else
                    {
                        geoInformation.GpsTime = strVal;
                    }
                }

                if (TryExtractIntVal(results, MibAttributes.GpsNumSatellites + "0", out val))
                {
                    geoInformation.NumOfSatellites = val;
                }
            }
        }

        public static bool TryExtractIntVal(IDictionary<string, SNMPVariable> results, string keyString, out int outVal, string errMsg = null)
        {
            outVal = 0;

            if (results.ContainsKey(keyString))
            {
                int val;
                if (int.TryParse(results[keyString].Value, out val))
                {
                    outVal = val;
                    return true;
                }
                // When errMsg is given, it replaces the default log text.
                ErrorLogger.addToLog((errMsg ?? keyString + " Parsing failed\n"), "Data parser", LogLevel.Error);
            }

            return false;
        }

        public static bool TryExtractStringVal(IDictionary<string, SNMPVariable> results, string keyString, out string outVal, string errMsg = null)
        {
            outVal = String.Empty;

            if (results.ContainsKey(keyString))
            {
                // A value that is present but null or empty is logged and treated as not found.
                if (!String.IsNullOrEmpty(results[keyString].Value))
                {
                    outVal = results[keyString].Value;
                    return true;
                }

                ErrorLogger.addToLog((errMsg ?? keyString + " String value is Null or Empty\n"), "Data parser", LogLevel.Error);
            }

            return false;
        }

        public static bool TryExtractUnsignIntVal(IDictionary<string, SNMPVariable> results, string keyString, out uint outVal, string errMsg = null)
        {
            outVal = 0;

            if (results.ContainsKey(keyString))
            {
                uint val;
                // Negative or non-numeric text fails uint.TryParse; for example, "-1" returns
                // false.
                if (uint.TryParse(results[keyString].Value, out val))
                {
                    outVal = val;
                    return true;
                }
                ErrorLogger.addToLog((errMsg ?? keyString + " String value is Null or Empty\n"), "Data parser", LogLevel.Error);
            }

            return false;
        }

        public static bool TryExtractDoubleVal(IDictionary<string, SNMPVariable> results, string keyString, out double outVal, string errMsg = null)
        {
            outVal = 0.0;

            if (results.ContainsKey(keyString))
            {
                // With NumberStyles.AllowThousands, text such as "1,234.5" is read as 1234.5.
                double val;
                // Parses with the invariant culture, so "31.5" reads the same under any host locale.
                if (double.TryParse(results[keyString].Value, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out val))
                {
                    outVal = val;
                    return true;
                }
                ErrorLogger.addToLog((errMsg ?? keyString + " String value is Null or Empty\n"), "Data parser", LogLevel.Error);
            }

            return false;
        }

        #endregion

    }
}
