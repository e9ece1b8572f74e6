/*
 * Decodes SNMP results for one base station into link monitoring, link configuration, CPE
 * configuration, traffic counter and band structures. The constructor keeps a capability object
 * and a dictionary of SNMP variables keyed by MIB attribute name plus an entry index. The instance
 * methods look their values up in that dictionary, while the static methods work on a raw byte
 * array passed in. Multi-byte numbers are read big-endian: each byte is formatted as two hex
 * digits and the joined string is parsed in base 16. ParseLinkMonitorData stores the session id
 * that ParseLinkCompData then matches, so monitor parsing must run first for a link. When the
 * debug simulator is active, link indexes and session ids are remapped through it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;

namespace WmuxDALImpl.Helpers
{
    /// <summary>
    /// Derives from ParseHelper. ParceCpeData uses that base class's TryExtractIntVal and
    /// TryExtractStringVal, branching on their success result, to read typed values out of the
    /// results dictionary.
    /// </summary>
    internal class BtsSnmpParseHelper : ParseHelper
    {
        /// <summary>
        /// Capability object for the bts. The link parsers cast it to ISupportMp to decide which
        /// optional fields to read, so it must implement that interface too; otherwise the cast
        /// throws.
        /// </summary>
        private ISupportBts _supportBts;
        /// <summary>
        /// SNMP variables keyed by a MIB attribute name concatenated with an entry index, e.g.
        /// LinksMonitorComp + 3. Every instance method reads this one dictionary.
        /// </summary>
        private Dictionary<string, SNMPVariable> _results;

        #region CTor

        /// <summary>
        /// creates new instance
        /// </summary>
        /// <param name="supportBts">specified bts instance</param>
        /// <param name="results"></param>
        // ReSharper disable once TooManyDependencies
        public BtsSnmpParseHelper(ISupportBts supportBts, Dictionary<string,SNMPVariable> results)
        {
            // Both references are kept as given, so later changes to the dictionary are seen by
            // the parse calls.
            _supportBts = supportBts;
            _results = results;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Parse monitoring data of links 
        /// </summary>
        /// <param name="i">link id</param>
        /// <param name="data">parameters links monitor struct </param>
        public bool ParseLinkMonitorData(int i, ref LinksCompData data)
        {
            // Any exception in the body is logged and turns into a false return, such as a missing
            // key, a record too short for a fixed offset or a failed ISupportMp cast. Fields
            // already written stay in data, and IsValid is not set.
            try
            {
                // With the debug simulator active, the link index is replaced by the simulator's
                // counter for it; otherwise i itself is the key suffix.
                int key = IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive ? IoC.Get<IDebugHsuMultiplier>().GetHsuCounter(i) : i;
                // The monitor record is a packed byte array read at fixed offsets. The indexer
                // throws when this key is absent, and the catch turns that into false.
                var connectionStatusBytes = _results[MibAttributes.LinksMonitorComp + key].ValueBytes;

                data.LinkState = connectionStatusBytes[0]; //LinksRegistrationStates enum from MIB
                data.WorkingMode = connectionStatusBytes[1];

                //uint
                string arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[2].ToString()));
                string arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[3].ToString()));
                string arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[4].ToString()));
                string arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[5].ToString()));

                // Bytes 2-5 form a big-endian 32-bit value: each byte becomes two hex digits and
                // the joined string is parsed in base 16, e.g. 00 00 01 2C gives "0000012c" = 300.
                // The result is kept as invariant decimal text.
                data.SessionId = (Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16)).ToString(CultureInfo.InvariantCulture);
                // A session id of 0 is stored as "-1" before any simulator override.
                // ParseLinkCompData compares its own parsed session id against this string.
                if (data.SessionId == "0")
                {
                    data.SessionId = "-1";
                }

                // In simulator mode a generated id replaces the parsed one, but only when the
                // generator returns a non-empty string.
                if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive)
                {
                    string id = IoC.Get<IDebugHsuMultiplier>().GenerateSessionId(i, data.SessionId);
                    if (!string.IsNullOrEmpty(id))
                    {
                        data.SessionId = id;
                    }
                }

                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[6].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[7].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[8].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[9].ToString()));
                // Bytes 6-9 and 10-13 hold the two Ethernet throughput values, parsed the same
                // way. Convert.ToInt32 with base 16 reads an eight-digit string that starts with 8
                // or higher as a negative two's-complement number.
                data.BtsEhtTput = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16); ;

                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[10].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[11].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[12].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[13].ToString()));
                data.CpeEhtTput = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);

                //int
                data.BtsRss = (connectionStatusBytes[14]| (0xFF << 8));
                // Byte 14 above is always ORed with 0xFF00, which sets its upper byte to all ones:
                // 0xC4 becomes 0xFFC4, which is -60 when read as a 16-bit signed number. Byte 15
                // is copied here and then overwritten by the sign-aware branch below.
                data.BtsRssBal = connectionStatusBytes[15];

                //int
                if (connectionStatusBytes[15] >= 128)
                {
                    // Only bytes of 128 or more get the 0xFF00 fill. So 0x05 stays 5, while 0xFB
                    // becomes 0xFFFB, which is -5 as a 16-bit signed value.
                    data.BtsRssBal = connectionStatusBytes[15] | (0xFF << 8);
                }
                else
                {
                    data.BtsRssBal = connectionStatusBytes[15];
                }

                //int
                data.CpeRss = connectionStatusBytes[16] | (0xFF << 8);

                //int
                if (connectionStatusBytes[17] >= 128)
                {
                    // Byte 16 (CpeRss) above gets the fill unconditionally, like byte 14. Byte 17
                    // (CpeRssBal) uses the same sign test as byte 15.
                    data.CpeRssBal = connectionStatusBytes[17] | (0xFF << 8);
                }
                else
                {
                    data.CpeRssBal = connectionStatusBytes[17];
                }

                // Byte 18 is copied as a single unsigned byte.
                data.TxOperMode = connectionStatusBytes[18]; //OperTypesApi enum from WMUX_MIB                

                // A running index now walks bytes 19-34 as four consecutive big-endian 32-bit
                // counters: CpeInBytes 19-22, CpeOutBytes 23-26, CpeInFrames 27-30, CpeOutFrames
                // 31-34.
                int index = 19;
                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[index].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                // Convert.ToUInt32 with base 16 keeps the full unsigned range, e.g. "ffffffff"
                // gives 4294967295 rather than -1.
                data.CpeInBytes = Convert.ToUInt32(arr1 + arr2 + arr3 + arr4, 16);

                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                data.CpeOutBytes = Convert.ToUInt32(arr1 + arr2 + arr3 + arr4, 16);

                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                data.CpeInFrames = Convert.ToUInt32(arr1 + arr2 + arr3 + arr4, 16);

                //uint
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                data.CpeOutFrames = Convert.ToUInt32(arr1 + arr2 + arr3 + arr4, 16);

                //asymmetric
                if (((ISupportMp)_supportBts).AsymmetricSupported)
                {
                    // Records longer than 109 bytes carry three 16-byte rate blocks at offsets 36,
                    // 78 and 94, ending at bytes 51, 93 and 109. Shorter records have only the
                    // block at 36, which then fills both the aggregate and the Lan1 fields.
                    if (connectionStatusBytes.Length > 109)
                    {
                        data.TxRxRate = ParseRxTxValues(new List<EthPortRates>
                                                            {
                                                                new EthPortRates {ParseIndex = 36, Port = EthPorts.Both},
                                                                new EthPortRates {ParseIndex = 78, Port = EthPorts.Lan1},
                                                                new EthPortRates {ParseIndex = 94, Port = EthPorts.Lan2},
                                                            }, connectionStatusBytes);
                    }
                    else
                    {
                        data.TxRxRate = ParseRxTxValues(new List<EthPortRates>
                                                            {
                                                                new EthPortRates {ParseIndex = 36, Port = EthPorts.Both},
                                                                new EthPortRates {ParseIndex = 36, Port = EthPorts.Lan1}
                                                            }, connectionStatusBytes);
                    }

                    // The peak throughput pair sits at bytes 52-55 and 56-59, so it is read only
                    // when byte 59 exists. Both values are parsed as signed, and neither is read
                    // at all unless AsymmetricSupported is true.
                    if (connectionStatusBytes.Length > 59)
                    {
                        index = 52;
                        //uint
                        arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[index].ToString()));
                        arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        data.DLPeakTput = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);

                        //uint
                        arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[++index].ToString()));
                        data.ULPeakTput = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);
                    }
                }

                // Byte 35 lies between the counters and the first rate block and is read whether
                // or not asymmetric data is present. A value of 255 is stored as -1.
                data.CpeId = connectionStatusBytes[35];
                if (data.CpeId == 255)
                {
                    data.CpeId = -1;
                }
                
                // From byte 60 on, each field is read only when the record reaches its last byte.
                // Shorter records leave those fields as they were, except where a default is
                // written.
                if (connectionStatusBytes.Length > 60)
                {
                    data.CpeChangeCounter = connectionStatusBytes[60];
                }
                else
                {
                    // Without byte 60, data.CpeChangeCounter is not set. Instead the simulator
                    // helper's IncreaseCpeChangeCounter is called for link i, whether or not the
                    // simulator is active.
                    IoC.Get<IDebugHsuMultiplier>().IncreaseCpeChangeCounter(i);
                }

                if (connectionStatusBytes.Length > 61)
                {
                    // Byte 61 uses the same sign test as the RSS balance bytes before the cast to
                    // the alignment enum. Without byte 61 the state is set to -1.
                    if (connectionStatusBytes[61] >= 128)
                    {
                        data.AntennaAlignmentState = (WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses)(connectionStatusBytes[61] | (0xFF << 8));
                    }
                    else
                    {
                        data.AntennaAlignmentState =
                            (WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses)(connectionStatusBytes[61]);
                    }
                }
                else
                {
                    data.AntennaAlignmentState = (WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses)(-1);
                }

                if (connectionStatusBytes.Length > 67)
                {
                    // Bytes 62-67 hold three BTS and three CPE chain RSS values. Each is copied
                    // and then given the unconditional 0xFF00 fill, as with BtsRss and CpeRss.
                    data.BtsChain1Rss = connectionStatusBytes[62];
                    data.BtsChain2Rss = connectionStatusBytes[63];
                    data.BtsChain3Rss = connectionStatusBytes[64];
                    data.CpeChain1Rss = connectionStatusBytes[65];
                    data.CpeChain2Rss = connectionStatusBytes[66];
                    data.CpeChain3Rss = connectionStatusBytes[67];

                    data.BtsChain1Rss = data.BtsChain1Rss | (0xFF << 8);
                    data.BtsChain2Rss = data.BtsChain2Rss | (0xFF << 8);
                    data.BtsChain3Rss = data.BtsChain3Rss | (0xFF << 8);
                    data.CpeChain1Rss = data.CpeChain1Rss | (0xFF << 8);
                    data.CpeChain2Rss = data.CpeChain2Rss | (0xFF << 8);
                    data.CpeChain3Rss = data.CpeChain3Rss | (0xFF << 8);
                }

                if (connectionStatusBytes.Length > 69)
                {
                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[68].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[69].ToString()));
                    // Bytes 68-69 form a big-endian 16-bit rate index, e.g. 00 0C gives 12.
                    data.CpeRateIndex = Convert.ToInt32(arr1 + arr2, 16);
                }

                // Both channel-bandwidth indexes default to -1 and keep that value unless the
                // record reaches byte 75.
                data.CpeCurrentCbwInd = -1; //invalid
                data.BtsCurrentCbwInd = -1;
                if (connectionStatusBytes.Length > 75)
                {
                    //int
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[70].ToString(CultureInfo.InvariantCulture)));
                    // Bytes 70-75 are read in this order: CPE bandwidth index, CPE SGI flag, BTS
                    // rate index (72-73, big-endian), BTS bandwidth index, BTS SGI flag. Single
                    // bytes go to hex text and back unchanged, and each SGI flag is true only for
                    // exactly 1.
                    data.CpeCurrentCbwInd = Convert.ToInt32(arr1, 16);

                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[71].ToString(CultureInfo.InvariantCulture)));
                    data.CpeIsSGI = (Convert.ToInt32(arr1, 16) == 1);

                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[72].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[73].ToString()));
                    data.BtsRateIndex = Convert.ToInt32(arr1 + arr2, 16);

                    //int
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[74].ToString(CultureInfo.InvariantCulture)));
                    data.BtsCurrentCbwInd = Convert.ToInt32(arr1, 16);

                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[75].ToString(CultureInfo.InvariantCulture)));
                    data.BtsIsSGI = (Convert.ToInt32(arr1, 16) == 1);
                }

                if (connectionStatusBytes.Length > 77)
                {
                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[76].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[77].ToString()));
                    // Bytes 76-77 give BsaAzimuth as a big-endian 16-bit value, e.g. 01 0E gives
                    // 270.
                    data.BsaAzimuth = Convert.ToInt32(arr1 + arr2, 16);
                }

                // Bytes 78-109 belong to the Lan1 and Lan2 rate blocks, so the next fields start
                // at 110. These two single bytes need the record to reach byte 111.
                if (connectionStatusBytes.Length > 111)
                {
                    data.TcPerf = connectionStatusBytes[110];
                    data.SyncEPerf = connectionStatusBytes[111];
                }

                if (connectionStatusBytes.Length > 112)
                {
                    // Byte 112 is stored as decimal text, e.g. 2 becomes "2".
                    data.AtpcStatus = (connectionStatusBytes[112]).ToString();
                }

                // Bytes 113-116 and 117-120 are the downlink and uplink throughput estimates, each
                // signed 32-bit big-endian.
                if (connectionStatusBytes.Length > 120)
                {
                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[113].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[114].ToString()));
                    arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[115].ToString()));
                    arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[116].ToString()));
                    data.DLThroughputEst = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);

                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[117].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[118].ToString()));
                    arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[119].ToString()));
                    arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[120].ToString()));
                    data.ULThroughputEst = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);
                }

                // Bytes 121-128 hold the two current LQD values. The group count at 129-130 is
                // nested inside and also needs byte 130 and IgmpSupported.
                if (connectionStatusBytes.Length > 128)
                {
                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[121].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[122].ToString()));
                    arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[123].ToString()));
                    arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[124].ToString()));
                    data.LqdCurrentDl = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);
                    //uint
                    arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[125].ToString()));
                    arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[126].ToString()));
                    arr3 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[127].ToString()));
                    arr4 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[128].ToString()));
                    data.LqdCurrentUl = Convert.ToInt32(arr1 + arr2 + arr3 + arr4, 16);

                    if (connectionStatusBytes.Length > 130)
                    {
                        if (((ISupportMp)_supportBts).IgmpSupported)
                        {
                            arr1 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[129].ToString()));
                            arr2 = string.Format("{0:x2}", Convert.ToUInt32(connectionStatusBytes[130].ToString()));
                            data.MgNumber = Convert.ToInt32(arr1 + arr2, 16);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the stack trace and message are logged; the caller learns of the failure
                // only from the false return.
                ErrorLogger.addToLog(ex.StackTrace,ex.Message);
                return false;
            }
            // IsValid is set only after every applicable field was read without an exception.
            data.IsValid = true;
            return true;
        }

        /// <summary>
        /// Parse compressed config attribute
        /// 
        /// <attribute name="linksConfigCompAttribute">
        /// <data type="DisplayString"/>
        /// <description>Value/Action</description>
        /// value placing rule (place meand length, number stands for position):
        /// comma saparetor
        /// fields :
        /// 1 - links session ID (place 9)
        /// 2 - CPE Link IP (place 15)
        /// 3 - CPE Link Name (place variable till next separator)
        /// 4 - CPE Link Location (place variable till next separator)
        /// 5 - CPE Link Serial (place variable till next separator - exactly 8 bytes)
        /// 6 - CPE Link MAC Address  (place variable till next separator - exactly 12 bytes)
        /// 7 - CPE Link Range Id   (place variable till next separator)
        /// 8 - CPE Link DL Max Thr. (place variable till next separator)
        /// 9 - CPE Link UL Max Thr. (place variable till next separator)
        /// 10 - CPE Link Capacity Limit (for backward compatibility)
        /// 11 - CPE Link External Antenna Type (for backward compatibility)
        /// 12 - Aggregate Capacity
        /// </attribute>
        /// </summary>
        /// <param name="i">entry index</param>
        /// <param name="monitoringData">monotiring data</param>
        /// <param name="withConfig">if true monitoring data is valid</param>
        internal void ParseLinkCompData(int i, LinksCompData monitoringData, out bool withConfig)
        {
            // withConfig stays false on every path that does not reach the session-id match: a
            // missing or empty entry, too few fields or a different session.
            withConfig = false;
            // Uses the same simulator key mapping as ParseLinkMonitorData, so both methods read
            // entries for the same link.
            int key = IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive ? IoC.Get<IDebugHsuMultiplier>().GetHsuCounter(i) : i;
            // A missing entry is skipped without logging, while an empty value or too few fields
            // is logged as an error.
            if (_results.ContainsKey(MibAttributes.LinksConfigComp + key))
            {
                if (!string.IsNullOrEmpty(_results[MibAttributes.LinksConfigComp + key].Value))
                {
                    var strArray = _results[MibAttributes.LinksConfigComp + key].Value.Split(',');
                    // At least nine comma-separated fields (indexes 0-8) are required. Later
                    // fields are optional and each is checked against the array length.
                    if (strArray.Length > 8)
                    {
                        // The session id arrives as hex text and is turned into decimal text to
                        // match the string ParseLinkMonitorData stored, e.g. "1F" becomes "31".
                        var par = Convert.ToInt32(strArray[0], 16).ToString(CultureInfo.InvariantCulture);
                        if (IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive)
                        {
                            // In simulator mode the session id for index i comes from the
                            // simulator instead of the config string.
                            par = IoC.Get<IDebugHsuMultiplier>().GetSessionIdByIndex(i);
                        }

                        // Config is applied only when it belongs to the session currently held in
                        // monitoringData. ParseLinkMonitorData must therefore have filled
                        // SessionId for the same link first.
                        if (monitoringData.SessionId == par)
                        {
                            withConfig = true;
                            var ip = strArray[1];
                            // The IP field is eight hex digits, two per octet, e.g. "C0A80001"
                            // gives 192.168.0.1. A shorter string makes Substring throw, and this
                            // method has no catch.
                            var x1 = Convert.ToInt32(ip.Substring(0, 2), 16);
                            var x2 = Convert.ToInt32(ip.Substring(2, 2), 16);
                            var x3 = Convert.ToInt32(ip.Substring(4, 2), 16);
                            var x4 = Convert.ToInt32(ip.Substring(6, 2), 16);

                            monitoringData.Ip = String.Format("{0}.{1}.{2}.{3}", x1, x2, x3, x4);
                            monitoringData.Name = strArray[2];
                            monitoringData.Location = strArray[3];
                            monitoringData.SerialNumber = strArray[4];
                            monitoringData.MacAddress = strArray[5];
                            // Range and both max throughput values are hex text parsed as int,
                            // e.g. "3E8" gives 1000.
                            monitoringData.Range = Convert.ToInt32(strArray[6], 16);
                            monitoringData.DLMaxTput = Convert.ToInt32(strArray[7], 16) ;
                            monitoringData.ULMaxTput = Convert.ToInt32(strArray[8], 16);

                            // When field 9 is absent, the capacity limit is Int32.MaxValue.
                            if (strArray.Length > 9)
                                monitoringData.CapacityLimit = Convert.ToInt32(strArray[9], 16);
                            else
                                monitoringData.CapacityLimit = Int32.MaxValue;

                            //vlan select indicates if links vlan choice is supported. Thus version will be 2.0.*.*+
                            monitoringData.CpeAntennaType = ((ISupportMp)_supportBts).VlanSuppoted ?
                                (strArray.Length > 10 ? Convert.ToInt32(strArray[10], 16) : 2)
                                : 2;

                            // AggregateCapacity is set only with the capacity license and a
                            // twelfth field, stored as decimal text; otherwise it keeps its
                            // previous value.
                            if (((ISupportMp)_supportBts).CapacityLicense)
                            {
                                if (strArray.Length > 11)
                                {
                                    monitoringData.AggregateCapacity = (Convert.ToInt32(strArray[11], 16)).ToString(CultureInfo.InvariantCulture);
                                }
                            }

                            // Fields 12 and 13 are read together, only when field 13 exists, and
                            // each flag is true only for the value 1.
                            if (strArray.Length > 13)
                            {
                                monitoringData.TcSupport = Convert.ToInt32(strArray[12], 16) == 1;
                                monitoringData.SyncESupport = Convert.ToInt32(strArray[13], 16) == 1;
                            }
                        }
                    }
                    else
                    {
                        // The index in the log message is the possibly simulator-mapped key, not
                        // i.
                        ErrorLogger.addToLog("Wrong compressed config data attribute length",
                            "UpdateLinkMonitorValues, index " + key, LogLevel.LOG_ERROR);
                    }
                }
                else
                {
                    ErrorLogger.addToLog("Wrong compressed config data", "UpdateLinkMonitorValues, index " + key, LogLevel.LOG_ERROR);
                }
            }
        }

        /// <summary>
        /// Parce from results into cpeConfigData
        /// </summary>
        /// <param name="index">CPE index in database</param>
        /// <param name="data">structure to parce into</param>
        /// <returns></returns>
        public bool ParceCpeData(int index, out CpeConfigData data)
        {
            // val is reused for each integer lookup below; data starts with only CpeId set.
            int val;
            data = new CpeConfigData { CpeId = index };

            // errMsgEnd is passed only to the time-slot and resource-count lookups; the other
            // lookups use the ParseHelper overload without it.
            string errMsgEnd = string.Format("CpeId {0}, Num of Time Slot not a number!!!", index);
            // If the time-slot count can't be extracted, parsing continues. If it is 0 or less,
            // the method returns false with data holding only CpeId.
            if (TryExtractIntVal(_results, MibAttributes.CpeNumberOfTs + index, out val, errMsgEnd))
            {
                if (val > 0) //0 - means no connected HSU 
                {
                    data.DownTs = val;
                    if (TryExtractIntVal(_results, MibAttributes.CpeNumberOfTsUp + index, out val, errMsgEnd))
                    {
                        data.UpTs = val;
                    }
                    else
                    {
                        // Without an uplink count, the uplink time slots copy the downlink value.
                        data.UpTs = data.DownTs;
                    }
                }
                else
                {
                    return false;
                }
            }

            if (TryExtractIntVal(_results, MibAttributes.HsuNumOfResourcesDl + index, out val, errMsgEnd))
            {
                int resType;
                // The resource type and delay sensitivity lookups are not checked; whatever their
                // out parameters hold is stored.
                TryExtractIntVal(_results, MibAttributes.HsuResourceType + index, out resType);
                data.ResourceType = resType;

                int delType;
                TryExtractIntVal(_results, MibAttributes.HsuDelaySensitivity + index, out delType);
                data.DelaySensitivity = delType;

                // A resource type of 3 returns false, leaving data with only the fields filled so
                // far.
                if (resType != 3) //mono sc
                {
                    data.DownResources = val;
                    if (TryExtractIntVal(_results, MibAttributes.HsuNumOfResourcesUl + index, out val, errMsgEnd))
                    {
                        data.UpResources = val;
                    }
                }
                else
                {
                    return false; //We decided to ignore requests from HSU's with mono service category esp. to avoid alarms from them 
                }
            }
            else
            {
                // If the downlink resource count is missing, the type is set to 3. Unlike the
                // branch above, parsing continues and the method can still return true.
                data.ResourceType = 3; // resource type was not read - assume it is mono SC
            }

            // Every remaining field is optional and is assigned only when its lookup succeeds, so
            // absent attributes leave the CpeConfigData defaults in place.
            string stringVal;
            if (TryExtractStringVal(_results, MibAttributes.CpeNameInBts + index, out stringVal))
            {
                data.Name = stringVal;
            }

            if (TryExtractStringVal(_results, MibAttributes.CpeLocationInBts + index, out stringVal))
            {
                data.Location = stringVal;
            }

            if (TryExtractIntVal(_results, MibAttributes.MirUpLink + index, out val))
            {
                data.UpMir = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.MirDownLink + index, out val))
            {
                data.DownMir = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.LinkQualityHsuActive + index, out val))
            {
                data.LqdActive = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.LinkQualityHsuBaselineDownlink + index, out val))
            {
                data.LqdBaseDl = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.LinkQualityHsuBaselineUplink + index, out val))
            {
                data.LqdBaseUl = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.AntennaAirTxMode + index, out val))
            {
                data.DualAntennaTxMode = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.MobilLevelInBts + index, out val))
            {
                data.MobilityLevel = val;
            }

            //HANDOVER
            if (TryExtractIntVal(_results, MibAttributes.MobilTypeInBts + index, out val))
            {
                data.MobilityType = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.CpeDesiredRateIndex + index, out val))
            {
                data.RateIndex = val;
            }

            if (TryExtractStringVal(_results, MibAttributes.MacAddrInBts + index, out stringVal))
            {
                data.MacAddrInBts = stringVal;
            }

            if (TryExtractIntVal(_results, MibAttributes.LanPortsConnection + index, out val))
            {
                // Only a value of exactly 1 maps to true.
                data.LanPortsConnection = (val == 1) ? true : false;
            }

            // Service Category
            if (TryExtractIntVal(_results, MibAttributes.CpeServiceCategory + index, out val))
            {
                data.ServiceCategoryId = val;
            }

            //RSS-Ho-Mobility-Threshold
            if (TryExtractIntVal(_results, MibAttributes.HbsRssHoMobilityThreshold + index, out val))
            {
                data.RssHoThreshold = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.ProtocolFilterDhcp + index, out val))
            {
                data.DhcpFilter = val;
            }

            if (TryExtractIntVal(_results, MibAttributes.ProtocolFilterPppoe + index, out val))
            {
                data.PppoeFilter = val;
            }

            // The log line is written on every path that returns true.
            GlobalMethods.Log(String.Format("Cpe Id {0} config data updated.", index));

            return true;
        }

        /// <summary>
        /// Parse Rx and Tx values
        /// </summary>
        /// <param name="portsList">ports list to parse</param>
        /// <param name="resValues">resulted byte array from system </param>
        /// <returns>fill result in the RxTx object</returns>
        internal static CTxRxRate ParseRxTxValues(List<EthPortRates> portsList, byte[] resValues)
        {
            // Each port entry names the start of a 16-byte block holding four big-endian 32-bit
            // values: Rx bytes, Tx bytes, Rx frames and Tx frames, in that order.
            CTxRxRate tx = new CTxRxRate();

            // resValues must reach startIndex + 15 for every entry. This method does not catch the
            // index exception; ParseLinkMonitorData, which calls it, does.
            foreach (var port in portsList)
            {
                // Port selects which CTxRxRate fields are written, and Both falls to the default
                // branch with the unsuffixed fields. A later entry for the same port overwrites an
                // earlier one.
                EthPorts ethPort = port.Port;
                int startIndex = port.ParseIndex;
                //uint 
                var arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex+1].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex+2].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex+3].ToString(CultureInfo.InvariantCulture)));
                switch (ethPort)
                {
                    case EthPorts.Lan1:
                        // Byte counts pass through CTxRxRate.GetInMbps before they are stored,
                        // while the frame counts below are stored as invariant decimal text.
                        tx.RxRateBytesLan1 = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                    case EthPorts.Lan2:
                        tx.RxRateBytesLan2 = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                    default:
                        tx.RxRateBytes = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                }

                //uint 
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 4].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 5].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 6].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 7].ToString(CultureInfo.InvariantCulture)));
                switch (ethPort)
                {
                    case EthPorts.Lan1:
                        tx.TxRateBytesLan1 = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                    case EthPorts.Lan2:
                        tx.TxRateBytesLan2 = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                    default:
                        tx.TxRateBytes = CTxRxRate.GetInMbps(Convert.ToUInt32(arr1, 16));
                        break;
                }
                
                //uint 
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 8].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 9].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 10].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 11].ToString(CultureInfo.InvariantCulture)));
                switch (ethPort)
                {
                    case EthPorts.Lan1:
                        tx.RxRateFramesLan1 = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                    case EthPorts.Lan2:
                        tx.RxRateFramesLan2 = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                    default:
                        tx.RxRateFrames = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                }

                //uint 
                arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 12].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 13].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 14].ToString(CultureInfo.InvariantCulture)));
                arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[startIndex + 15].ToString(CultureInfo.InvariantCulture)));
                switch (ethPort)
                {
                    case EthPorts.Lan1:
                        tx.TxRateFramesLan1 = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                    case EthPorts.Lan2:
                        tx.TxRateFramesLan2 = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                    default:
                        tx.TxRateFrames = Convert.ToUInt32(arr1, 16).ToString(CultureInfo.InvariantCulture);
                        break;
                }
            }

            return tx;
        }

        /// <summary>
        /// Calculate the traffic counters 
        /// </summary>
        /// <param name="resValues">byte array of results</param>
        /// <returns>CTxRxRate object with all kinds of traffic counters</returns>
        public static CTxRxRate CalculateTrafficCounters(byte[] resValues)
        {
            // Reads a fixed layout of big-endian unsigned values: bytes 6-9 Rx bytes, 10-13 Tx
            // bytes, 14-17 Rx frames, 18-21 Tx frames. The array needs at least 22 bytes, and a
            // shorter one throws to the caller.
            CTxRxRate tx = new CTxRxRate();
            //uint
            var arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[6].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[7].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[8].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[9].ToString()));
            // Unlike ParseRxTxValues, each raw value goes through the matching instance method of
            // the new object: GetRxBytes, GetTxBytes, GetRxFrames or GetTxFrames.
            tx.RxRateBytes = tx.GetRxBytes(Convert.ToUInt32(arr1, 16));

            //uint
            arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[10].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[11].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[12].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[13].ToString()));
            tx.TxRateBytes = tx.GetTxBytes(Convert.ToUInt32(arr1, 16));

            //uint
            arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[14].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[15].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[16].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[17].ToString()));
            tx.RxRateFrames = tx.GetRxFrames(Convert.ToUInt32(arr1, 16));


            //uint
            arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[18].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[19].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[20].ToString()));
            arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[21].ToString()));
            tx.TxRateFrames = tx.GetTxFrames(Convert.ToUInt32(arr1, 16));

            return tx;
        }

        /// <summary>
        /// Parse bands data
        /// </summary>
        /// <param name="resValues"></param>
        /// <param name="comboBands"></param>
        public static void ParseBandData(byte[] resValues, List<IBand> comboBands)
        {
            // Any exception is logged and swallowed. Bands finished before it stay in comboBands,
            // which belongs to the caller and is appended to, never cleared.
            try
            {
                // Byte 1 gives the band count and band headers start at byte 6. Each band's length
                // varies, so HeaderCounter moves to the offset ParseBandsCbwList returns.
                int HeaderStartIndex = 6;
                int nunOfBands;

                nunOfBands = Convert.ToInt32(resValues[1]);

                int HeaderCounter = HeaderStartIndex;
                CBand band = null;

                for (int bandCounter = 0; bandCounter < nunOfBands; bandCounter++)
                {
                    // Header bytes 0-2 form a 24-bit big-endian frequency id stored as decimal
                    // text, e.g. 00 13 88 gives "5000".
                    string arr1 = string.Format("{0:x2}", Convert.ToUInt32(resValues[HeaderCounter].ToString()));
                    arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[HeaderCounter + 1].ToString()));
                    arr1 += string.Format("{0:x2}", Convert.ToUInt32(resValues[HeaderCounter + 2].ToString()));
               
                    band = new CBand { FreqId = int.Parse(arr1, NumberStyles.HexNumber).ToString() };

                    // Header byte 11 serves as both the hopping test and the manager's resolution;
                    // a value above 100 marks the band as hopping.
                    int opType = Convert.ToInt32(resValues[HeaderCounter + 11]);
                    if (opType > 100)
                    {
                        band.SwitchOperation = BLConsts.eComboSwitchOperations.Combo_HOPPING;
                    }

                    // The channel manager type follows SwitchOperation. ParseBandsCbwList checks
                    // that type to choose between building a channel list and initialising admin
                    // states.
                    if (band.SwitchOperation == BLConsts.eComboSwitchOperations.Combo_HOPPING)
                    {
                        band.ChannelManager = new ChannelManagerHR();
                    }
                    else
                    {
                        band.ChannelManager = new ChannelManagerCommon();
                    }

                    // The resolution must be set before ParseBandsCbwList runs, because it divides
                    // the frequency span by this value.
                    band.ChannelManager.Resolution = opType;

                    HeaderCounter = ParseBandsCbwList(band, resValues, HeaderCounter);

                    comboBands.Add(band);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Parse CBW List by TLV convention
        /// </summary>
        /// <param name="resValues">array to parse</param>
        /// <param name="band">band to fill information in</param>
        /// <param name="countNumberOfBytesUntilNow">current counter</param>
        /// <returns>how many bytes were parsed until now</returns>
        public static int ParseBandsCbwList(IBand band, byte[] resValues, int countNumberOfBytesUntilNow)
        {
            // Offsets are relative to the band header: byte 3 is the index, bytes 4-5 a CBW
            // bitmask, 6-7 the minimum and 8-9 the maximum frequency. The header is 12 bytes, and
            // per-CBW entries follow it.
            band.Index = Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 3]);

            //temporary list of available channel indexes
            var cbwIndexes = new List<int>();

            var sint1 = string.Format("{0:x2}", Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 4].ToString()));
            var sint2 = string.Format("{0:x2}", Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 5].ToString()));

            // The 16-bit mask is written in binary and reversed so that string position i is bit
            // i, and each set bit adds index i. For example, 0x0006 gives "110", reversed "011",
            // so indexes 1 and 2.
            string cbwN1N2 = Convert.ToString(int.Parse(sint1 + sint2, NumberStyles.HexNumber), 2);
            char[] ArrReverse = cbwN1N2.ToCharArray();
            Array.Reverse(ArrReverse);
            cbwN1N2 = new string(ArrReverse);

            for (int i = 0; i < cbwN1N2.Length; i++)
            {
                if (cbwN1N2[i] == '1')
                {
                    cbwIndexes.Add(i);
                }
            }

            // The CBW list is rebuilt from scratch on every parse.
            band.ChannelManager.CbwList.Clear();

            // read spectrum and set data accordingly
            string tempArr1 = string.Format("{0:x2}", Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 6].ToString()));
            tempArr1 += string.Format("{0:x2}", Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 7].ToString()));
            band.ChannelManager.MinFrequency = int.Parse(tempArr1, NumberStyles.HexNumber);

            string tempArr2 = string.Format("{0:x2}", Convert.ToUInt32(resValues[countNumberOfBytesUntilNow + 8].ToString()));
            tempArr2 += string.Format("{0:x2}", Convert.ToUInt32(resValues[countNumberOfBytesUntilNow + 9].ToString()));
            band.ChannelManager.MaxFrequency = int.Parse(tempArr2, NumberStyles.HexNumber);

            countNumberOfBytesUntilNow += 12;

            var adminStates = new List<string>();

            // numOfBits counts channel positions from min to max inclusive at the manager's
            // resolution, e.g. 5000-5100 at 5 gives 21 bits, stored in 3 bytes.
            var numOfBits = Convert.ToInt32((band.ChannelManager.MaxFrequency - band.ChannelManager.MinFrequency) / band.ChannelManager.Resolution) + 1;
            var numOfBytes = Convert.ToInt32(Math.Ceiling(numOfBits / 8.0));
            // One encoded entry follows for each set mask bit, in ascending bit order, and each
            // starts with an encoding byte.
            for (int j = 0; j < cbwIndexes.Count; j++)
            {
                // we assume that bits are ordered correctly!!!
                var encoding = Convert.ToInt32(resValues[countNumberOfBytesUntilNow]);
                ++countNumberOfBytesUntilNow;

                // Any other encoding adds no admin state and consumes only its encoding byte, so
                // adminStates can end up shorter than cbwIndexes.
                switch (encoding)
                {
                    case 1: //no spear frequencies - all channels available
                        // Encoding 1 has no payload and marks all numOfBits positions available.
                        adminStates.Add(new string(new char[numOfBits]).Replace('\0', '1'));
                        break;
                    case 2: //arbitrary frequencies
                        var adminState = new StringBuilder();
                        var cbwArray = new byte[numOfBytes];

                        //off load the CBW from the msg
                        for (int i = 0; i < numOfBytes; i++)
                        {
                            // The bitmap is copied out starting just after the encoding byte.
                            cbwArray[i] = resValues[countNumberOfBytesUntilNow + i];
                        }

                        //get the bitwise status into string
                        var cbwState = new BitArray(cbwArray);
                        // BitArray yields the least significant bit of the first byte first, so
                        // position 0 is bit 0 of byte 0. Padding bits past numOfBits in the last
                        // byte are dropped.
                        for (int i = 0; i < numOfBits; i++)
                        {
                            adminState.Append((cbwState[i]) ? "1" : "0");
                        }

                        adminStates.Add(string.Join("", adminState));

                        // The cursor skips the whole bitmap, padding included.
                        countNumberOfBytesUntilNow += numOfBytes;
                        break;
                    case 3: //frequency range
                        // Encoding 3 carries two count bytes: leading unavailable positions, then
                        // available ones, with the rest unavailable. With 21 bits, 3 and 5 give 3
                        // zeros, 5 ones and 13 zeros. If the counts add up to more than numOfBits,
                        // the char array size is negative and it throws.
                        var val1 = Convert.ToInt32(resValues[countNumberOfBytesUntilNow]);
                        var val2 = Convert.ToInt32(resValues[countNumberOfBytesUntilNow + 1]);

                        var emptyBits = new string(new char[val1]).Replace('\0', '0');
                        var availableBits = new string(new char[val2]).Replace('\0', '1');
                        var remainBits = new string(new char[numOfBits - (val1 + val2)]).Replace('\0', '0');

                        adminStates.Add(emptyBits + availableBits + remainBits);
                        countNumberOfBytesUntilNow += 2;

                        break;
                }

                // CbwIndex is the mask bit plus one (bit 2 gives 3), and both value fields come
                // from GlobalConsts.CbwIndexMapping at that index.
                var cbw = new CBW
                    {
                        CbwIndex = cbwIndexes[j] + 1,
                        CbwValue = GlobalConsts.CbwIndexMapping[cbwIndexes[j] + 1],
                        CbwDisplayValue = GlobalConsts.CbwIndexMapping[cbwIndexes[j] + 1].ToString(),
                        CbwState = GlobalConsts.eCBWACSStates.Configured
                    };

                band.ChannelManager.CbwList.Add(cbw);
            }

            // set channel list for HR and init CBW Admin States
            if (band.ChannelManager is IChannelManagerHR)
            {
                ((ChannelManagerHR) band.ChannelManager).ChannelsList =
                    ChannelManagerHR.BuildChannelsList(band.ChannelManager.MinFrequency,
                                                       band.ChannelManager.MaxFrequency,
                                                       band.ChannelManager.Resolution);

                // Hopping managers get a channel list built from the frequency range and
                // resolution, and their CBWs are sorted by value. The admin state strings are not
                // used on this path.
                band.ChannelManager.CbwList.Sort((cbw1, cbw2) => cbw1.CbwValue.CompareTo(cbw2.CbwValue));
            }
            else if (band.ChannelManager is ChannelManagerCommon)
            {
                (band.ChannelManager as ChannelManagerCommon).InitCbwAdminStates(adminStates, cbwIndexes);
            }

            // The returned offset is just past this band's last CBW entry, which is where the next
            // band header starts.
            return countNumberOfBytesUntilNow; // in what stage we are finished with band parsong
        }

        #endregion
    }
}
