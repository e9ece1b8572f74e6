/*
 * Reads typed values out of SNMP result dictionaries and splits a channel list string into
 * numbers. The three TryExtract methods share one pattern. The out value is preset to 0 or the
 * empty string, a missing key returns false without logging, and a value that is present but
 * unusable is logged at ERROR level before returning false.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    internal class ParseHelper
    {
        public bool TryExtractIntVal(IDictionary<string, SNMPVariable> results, string keyString, out int outVal, string errMsg = null)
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
                else
                {
                    // When errMsg is given, it replaces the whole message. The ?? operator binds
                    // looser than +, so the suffix is added only to the key name.
                    ErrorLogger.addToLog(errMsg ?? keyString + " Parsing failed\n", this.GetType().Name, LogLevel.ERROR);
                }
            }
            return false;
        }

        /// <summary>
        /// Succeeds for any non-empty value without further checks; null and empty values are
        /// logged and return false.
        /// </summary>
        public bool TryExtractStringVal(IDictionary<string, SNMPVariable> results, string  keyString, out string outVal, string errMsg = null)
        {
            outVal = string.Empty;
            if (results.ContainsKey(keyString))
            {
                if (!string.IsNullOrEmpty(results[keyString].Value))
                {
                    outVal = results[keyString].Value;
                    return true;
                }
                else
                {
                    ErrorLogger.addToLog(errMsg ?? keyString + " String value is Null or Empty\n", this.GetType().Name, LogLevel.ERROR);
                }
            }
            return false;
        }

        public bool TryExtractUnsignIntVal(IDictionary<string, SNMPVariable> results, string keyString, out uint outVal, string errMsg = null)
        {
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                uint val;
                if (uint.TryParse(results[keyString].Value, out val))
                {
                    outVal = val;
                    return true;
                }
                else
                {
                    ErrorLogger.addToLog(errMsg ?? keyString + " String value is Null or Empty\n", this.GetType().Name, LogLevel.ERROR);
                }
            }
            return false;
        }

        /// <summary>
        /// Splits on '|' and keeps each piece that parses as a double; the rest are logged and
        /// skipped. Example: "5180|5200|x" gives 5180 and 5200 plus one log entry, and an empty
        /// string gives an empty list plus one log entry. A null argument throws in Split, before
        /// the loop's try block.
        /// </summary>
        public static List<double> TryExtractListOfChannelListFromstring(string channelListString)
        {
            var toReturn = new List<double>();
            foreach (var freq in channelListString.Split('|'))
            {
                try
                {
                    double val;
                    if (double.TryParse(freq, out val))
                    {
                        toReturn.Add(val);
                    }
                    else
                    {
                        ErrorLogger.addToLog("channel not a number", "ParseHelper", LogLevel.ERROR);
                    }
                }
                catch (Exception e)
                {
                    ErrorLogger.addToLog(e.Message, "ParseHelper", LogLevel.ERROR);
                }
            }
            return toReturn;
        }
    }
}
