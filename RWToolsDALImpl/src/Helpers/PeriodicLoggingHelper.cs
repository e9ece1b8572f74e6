/*
 * Builds the data for periodic device logging and writes it to XML. The constructor loads the
 * allowed EC names from the PreservedEcs resources. ParseAgainstEcs keeps only the lines of an
 * INI-style file whose name is in that list, and splits each value on '|'. AddInventoryData
 * flattens a device into fixed name/value strings. WriteToFile writes a list of
 * IPeriodicLoggingData under one Root element, as an Inventory element followed by a Configuration
 * element for each item.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxCommonCS.Modules.Classes;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;

namespace RW_ToolsDALImpl.Helpers
{
    public class PeriodicLoggingHelper
    {
        /// <summary>
        /// The allowed EC names that ParseAgainstEcs matches line names against. The constructor
        /// replaces the empty list with one built from resource values.
        /// </summary>
        private readonly List<String> _preservedEcs;
        
        private const string INVENTORY_TAG = "Inventory";
        private const string CONFIGURATION_TAG = "Configuration";
        private const string VALUE_TAG = "value";
        private const string ROOT_TAG = "Root";

        public PeriodicLoggingHelper()
        {
            _preservedEcs = new List<string>();
            // With tryParents set, lookup falls back to parent or neutral culture resources. Only
            // entry values are kept as EC names; resource keys are ignored.
            var resourceSet = PreservedEcs.ResourceManager.GetResourceSet(
                CultureInfo.CurrentUICulture,
                createIfNotExists: true,
                tryParents: true
                );
            _preservedEcs = resourceSet.Cast<DictionaryEntry>()
                .Select(x => (String) x.Value).ToList();
        }


        public Dictionary<string, List<string>> ParseAgainstEcs(string iniPath, out string errMsg)
        {
            errMsg = String.Empty;
            var resultDictionary = new Dictionary<string, List<string>>();
            try
            {
                if (File.Exists(iniPath))
                {
                    // Splitting on '\n' leaves a trailing '\r' on CRLF lines, which the Trim below
                    // removes.
                    var lines = File.ReadAllText(iniPath).Split('\n').ToList();

                    foreach (var l in lines)
                    {
                        // Example: "Foo=a|b|;" becomes "Foo=a|b|". That gives section "Foo" and
                        // keys ["a","b"], because RemoveEmptyEntries drops the empty piece after
                        // the last '|'.
                        var line = l.Trim().TrimEnd(';');
                        if (line == String.Empty || (line.StartsWith("[") && line.EndsWith("]")))
                            continue;
                        // A count of 2 keeps any later '=' inside the value. A listed name with no
                        // '=' leaves entries with one element, so entries[1] throws and the catch
                        // returns null.
                        var entries = line.Split(new[] { '=' }, 2);

                        // The name is not trimmed, so "Foo =a" yields "Foo ", which must match a
                        // preserved name exactly.
                        var section = entries[0];

                        if (String.IsNullOrEmpty(section)
                            || (_preservedEcs !=null && _preservedEcs.Contains(section) == false))
                            continue;

                        var keys = new List<string>(entries[1].Trim().Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries));

                        if (keys.Count > 0)
                        {
                            // Add throws on a repeated section name, and the catch then turns the
                            // whole parse into null.
                            resultDictionary.Add(section, keys);
                        }
                    }

                    // Callers can tell outcomes apart: null means an exception, and an empty
                    // dictionary with errMsg set means the file was missing or nothing matched.
                    if (resultDictionary.Count == 0)
                        errMsg = "No sections/key been found in file";

                    return resultDictionary;
                }
                else
                {
                    errMsg = "File not exits";
                    return resultDictionary;
                }
            }
            catch (Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
                return null;
            }
        }

        public bool WriteToFile(List<IPeriodicLoggingData> dataList, string fileName)
        {
            var settings = new XmlWriterSettings {Indent = true, IndentChars = "    "};
            try
            {
                using (var writer = XmlWriter.Create(fileName, settings))
                {
                    writer.WriteStartDocument();
                    writer.WriteStartElement(ROOT_TAG);
                    // A null item returns false at once; leaving the using block disposes the
                    // writer with whatever was already written.
                    foreach (IPeriodicLoggingData data in dataList)
                    {
                        if (data == null)
                            return false;

                        // Dictionary keys become element names, so a key that is not a valid XML
                        // name makes the writer throw, and the method returns false.
                        writer.WriteStartElement(INVENTORY_TAG);
                        if (data.SnmpInventory != null)
                        {
                            foreach (var i in data.SnmpInventory)
                            {
                                writer.WriteStartElement(i.Key);
                                writer.WriteElementString(VALUE_TAG, i.Value);
                                writer.WriteEndElement();
                            }
                        }
                        writer.WriteEndElement();

                        writer.WriteStartElement(CONFIGURATION_TAG);
                        if (data.Configuration != null)
                        {
                            foreach (var c in data.Configuration)
                            {
                                // Each configuration section becomes one element holding a value
                                // child for every entry in its list.
                                writer.WriteStartElement(c.Key);
                                foreach (var e in c.Value) //Each ec under section
                                {
                                    writer.WriteElementString(VALUE_TAG, e);
                                }
                                writer.WriteEndElement();
                            }
                        }
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                    writer.WriteEndDocument();
                    writer.Flush();
                }
            }
            catch (Exception x)
            {
                // Failures are logged to both the error log and syslog before returning false.
                ErrorLogger.addToLog(x.StackTrace, x.Message);
                SysLogger.Log(String.Format("Can't write log file {0}", fileName),
                    GlobalConsts.SysLogLevel.ERROR,
                    GlobalConsts.SysLogFacility.USER);
                return false;
            }
            return true;
        }

        public Dictionary<String, String> AddInventoryData(ISnmpBasedDeviceForSwu device)
        {
            var result = new Dictionary<string, string>();

            if (device == null)
                return result;

           // The converter result is cast straight to DateTime and formatted with the current
           // culture's AM/PM designators.
           var upTime = (DateTime)new UpTimeConverter().Convert(
              device.SysUpTime, null, null, null);
           string localServerTime = upTime.ToString("MM/dd/yyyy h:mm:ss tt",
                    CultureInfo.CurrentCulture.DateTimeFormat);

           var mac = new MacAddressConvertor().Convert(device.MacAddress, null, null, null).ToString();

           var frequency = FrequencyConverter(device.Frequency);

           result.Add("Ip", device.IpAddress);
           result.Add("SysUptime", localServerTime);
           result.Add("SysName", device.SiteName);
           result.Add("SysObjectId", device.SysObjectId);
           result.Add("MacAddress", mac);
           result.Add("HwRev", device.HwVersion);
           result.Add("SwRev", device.Release);
           result.Add("ProductID", device.ProductId);
           result.Add("ProductName", device.ProductName);
           result.Add("SerialNumber", device.SerialNumber);
           result.Add("OverTheAir", device.ConnectionType.ToString());
           result.Add("Frequency", frequency);
           return result;
        }

        /// <summary>
        /// Traced values: 5800000 is above 1000000 and gives "5800.00 [MHz]". 2400 gives "2.400
        /// [GHz]". Exactly 1000000 takes the GHz branch and gives "1000.000 [GHz]".
        /// </summary>
        internal static string FrequencyConverter(double freq)
        {
            double res;
            String stringRes = String.Empty;
            if (double.TryParse(freq.ToString(CultureInfo.InvariantCulture), out res))
            {
                stringRes = String.Format(res > 1000000 ? "{0:0000.00} [MHz]" : "{0:0.000} [GHz]", res / 1000);
            }
            return stringRes;
        }
    }
}
