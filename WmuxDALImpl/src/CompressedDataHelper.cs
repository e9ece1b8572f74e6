/*
 * Decodes fixed-layout byte records into performance, spectrum and sector data objects. Each
 * parser first turns the bytes into two-digit hex strings with ParseHexToStrings. It then joins
 * consecutive strings and converts them in base 16, which reads multi-byte fields big-endian,
 * while single signed bytes are read straight from the array. Field offsets are fixed, so a record
 * shorter than the highest offset used makes a list or array indexer throw. Spectrum timestamps
 * become dates through CalcTimeStamp, measured from the element's SysUpTime.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    internal static class CompressedDataHelper
    {
        /// <summary>
        /// Formats each byte as two lowercase hex digits with a leading zero, so four joined
        /// strings always form an eight-digit 32-bit value. Example: bytes 00 00 01 2C become
        /// "0000012c", which converts to 300.
        /// </summary>
        internal static List<string> ParseHexToStrings(byte[] resValues)
        {
            int len = resValues.Length;
            List<string> lstHex = new List<string>(len);
            for (int i = 0; i < len; i++)
            {
                lstHex.Add(string.Format("{0:x2}", Convert.ToUInt32(resValues[i].ToString())));
            }
            return lstHex;
        }

        /// <summary>
        /// Needs at least 53 bytes. Counters at offsets 0 to 15 are read unsigned. Thresholds and
        /// byte totals from offset 19 on use Convert.ToInt32, so a field with its top bit set comes
        /// out negative: "ffffffb0" gives -80. The RSL bytes show zero as "0" and otherwise OR in
        /// 0xFFFFFF00, which yields a negative number: 0xB0 (176) becomes -80.
        /// </summary>
        internal static IPerformanceData ParsePerfMonMajorTable(byte[] resValues)
        {
            MajorPerfData majorPerfData = new MajorPerfData();

            var lstHex = ParseHexToStrings(resValues);
            //UAS
            string hexValues = lstHex[0] + lstHex[1] + lstHex[2] + lstHex[3];
            majorPerfData.UAS = Convert.ToUInt32(hexValues, 16).ToString();

            //ES
            hexValues = lstHex[4] + lstHex[5] + lstHex[6] + lstHex[7];
            majorPerfData.ES = Convert.ToUInt32(hexValues, 16).ToString();

            //SES
            hexValues = lstHex[8] + lstHex[9] + lstHex[10] + lstHex[11];
            majorPerfData.SES = Convert.ToUInt32(hexValues, 16).ToString();

            //BBE
            hexValues = lstHex[12] + lstHex[13] + lstHex[14] + lstHex[15];
            majorPerfData.BBE = Convert.ToUInt32(hexValues, 16).ToString();

            //Integrity
            hexValues = lstHex[16];
            // Integrity is true only for the exact value 1.
            majorPerfData.Integrity = (Convert.ToUInt32(hexValues, 16) == 1) ? true : false;

            //MinRSL
            majorPerfData.MinRSL = (resValues[17] == 0) ? "0" : ((resValues[17] | unchecked((int)0xFFFFFF00))).ToString();

            //MaxRSL
            majorPerfData.MaxRSL = (resValues[18] == 0) ? "0" : ((resValues[18] | unchecked((int)0xFFFFFF00))).ToString();

            //MaxRssThresh1
            hexValues = lstHex[19] + lstHex[20] + lstHex[21] + lstHex[22];
            majorPerfData.RSLThresh1 = Convert.ToInt32(hexValues, 16).ToString();

            //MaxRssThresh2
            hexValues = lstHex[23] + lstHex[24] + lstHex[25] + lstHex[26];
            majorPerfData.RSLThresh2 = Convert.ToInt32(hexValues, 16).ToString();

            //MinTSL
            int minTsl = resValues[27];
            // The TSL bytes are sign-extended only from 128 up, so 0x0A stays 10 while 0xF6
            // becomes -10. Zero needs no special case here, unlike the RSL bytes.
            majorPerfData.MinTSL = (minTsl < 128) ? minTsl.ToString() : ((minTsl | unchecked((int)0xFFFFFF00))).ToString();

            //MaxTSL
            int maxTsl = resValues[28];
            majorPerfData.MaxTSL = (maxTsl < 128) ? maxTsl.ToString() : ((maxTsl | unchecked((int)0xFFFFFF00))).ToString();

            //TSLThresh
            hexValues = lstHex[29] + lstHex[30] + lstHex[31] + lstHex[32];
            majorPerfData.TSLThresh = Convert.ToInt32(hexValues, 16).ToString();

            //MaxBerThresh
            hexValues = lstHex[33] + lstHex[34] + lstHex[35] + lstHex[36];
            majorPerfData.BBERThresh = Convert.ToInt32(hexValues, 16).ToString();

            //RxMBytes
            hexValues = lstHex[37] + lstHex[38] + lstHex[39] + lstHex[40];
            majorPerfData.RxMBytes = Convert.ToInt32(hexValues, 16).ToString();

            //TxMBytes
            hexValues = lstHex[41] + lstHex[42] + lstHex[43] + lstHex[44];
            majorPerfData.TxMBytes = Convert.ToInt32(hexValues, 16).ToString();

            //CapacityThresh
            hexValues = lstHex[45] + lstHex[46] + lstHex[47] + lstHex[48];
            majorPerfData.CapacityThresh = Convert.ToInt32(hexValues, 16).ToString();

            //TrafficThresh
            hexValues = lstHex[49] + lstHex[50] + lstHex[51] + lstHex[52];
            majorPerfData.TrafficThresh = Convert.ToInt32(hexValues, 16).ToString();

            return majorPerfData;
        }
        
        /// <summary>
        /// Needs at least 37 bytes. The layout matches the major table up to Integrity; every later
        /// field is read unsigned, so no value here comes out negative.
        /// </summary>
        internal static IPerformanceData ParsePerfBasicTable(byte[] resValues)
        {
            BasicPerfData basicPerfData = new BasicPerfData();

            var lstHex = ParseHexToStrings(resValues);
            //UAS
            string hexValues = lstHex[0] + lstHex[1] + lstHex[2] + lstHex[3];
            basicPerfData.UAS = Convert.ToUInt32(hexValues, 16).ToString();

            //ES
            hexValues = lstHex[4] + lstHex[5] + lstHex[6] + lstHex[7];
            basicPerfData.ES = Convert.ToUInt32(hexValues, 16).ToString();

            //SES
            hexValues = lstHex[8] + lstHex[9] + lstHex[10] + lstHex[11];
            basicPerfData.SES = Convert.ToUInt32(hexValues, 16).ToString();

            //BBE
            hexValues = lstHex[12] + lstHex[13] + lstHex[14] + lstHex[15];
            basicPerfData.BBE = Convert.ToUInt32(hexValues, 16).ToString();

            //Integrity
            hexValues = lstHex[16];
            basicPerfData.Integrity = (Convert.ToUInt32(hexValues, 16) == 1) ? true : false;


            //RxMBytes
            hexValues = lstHex[17] + lstHex[18] + lstHex[19] + lstHex[20];
            basicPerfData.RxMBytes = Convert.ToUInt32(hexValues, 16).ToString();

            //TxMBytes
            hexValues = lstHex[21] + lstHex[22] + lstHex[23] + lstHex[24];
            basicPerfData.TxMBytes = Convert.ToUInt32(hexValues, 16).ToString();

            //CapacityThresh
            hexValues = lstHex[25] + lstHex[26] + lstHex[27] + lstHex[28];
            basicPerfData.CapacityThresh = Convert.ToUInt32(hexValues, 16).ToString();

            //TrafficThresh
            hexValues = lstHex[29] + lstHex[30] + lstHex[31] + lstHex[32];
            basicPerfData.TrafficThresh = Convert.ToUInt32(hexValues, 16).ToString();

            //ActiveSeconds
            hexValues = lstHex[33] + lstHex[34] + lstHex[35] + lstHex[36];
            basicPerfData.ActiveSeconds = Convert.ToUInt32(hexValues, 16).ToString();

            return basicPerfData;
        }

        /// <summary>
        /// Each array in resValues is one channel record of at least 27 bytes. Frequency, the
        /// flags, the timestamps and MaxBtsRss are shared by both antennas. Bytes 9, 11 and 13 feed
        /// antenna A's current, average and max values, and bytes 10, 12 and 14 feed antenna B's.
        /// Each flag is true only for the value 2.
        /// </summary>
        internal static void ParseSpectrumData(List<byte[]> resValues, ref SpectrumElement spectrumElement)
        {
            List<ISpectrumChannel> antAChannels = new List<ISpectrumChannel>();
            List<ISpectrumChannel> antBChannels = new List<ISpectrumChannel>();
            foreach (var currentChannel in resValues)
            {
                SpectrumChannel spA = new SpectrumChannel();
                SpectrumChannel spB = new SpectrumChannel();
                List<string> lstHex = ParseHexToStrings(currentChannel);
                string hexValues = lstHex[0] + lstHex[1] + lstHex[2] + lstHex[3];
                spA.Frequency = spB.Frequency = Convert.ToUInt32(hexValues, 16);
                hexValues = lstHex[4];
                spA.IsScanned = spB.IsScanned = (Convert.ToUInt32(hexValues, 16) == 2);
                hexValues = lstHex[5] + lstHex[6] + lstHex[7] + lstHex[8];
                spA.TimeStamp = spB.TimeStamp = CalcTimeStamp(spectrumElement.SysUpTime, Convert.ToUInt32(hexValues, 16));

                // OR-ing in 0xFFFFFF00 makes every result negative: 0xC4 (196) becomes -60, and a
                // zero byte becomes -256.
                spA.CurrentValue = currentChannel[9] | unchecked((int)0xFFFFFF00);
                spB.CurrentValue = currentChannel[10] | unchecked((int)0xFFFFFF00);
                spA.AverageValue = currentChannel[11] | unchecked((int)0xFFFFFF00);
                spB.AverageValue = currentChannel[12] | unchecked((int)0xFFFFFF00);
                spA.MaxValue = currentChannel[13] | unchecked((int)0xFFFFFF00);
                spB.MaxValue = currentChannel[14] | unchecked((int)0xFFFFFF00);

                hexValues = lstHex[15];
                spA.CacPerformed = spB.CacPerformed = (Convert.ToUInt32(hexValues, 16) == 2);

                hexValues = lstHex[16] + lstHex[17] + lstHex[18] + lstHex[19];
                spA.LastCacTimeStamp = spB.LastCacTimeStamp = CalcTimeStamp(spectrumElement.SysUpTime, Convert.ToUInt32(hexValues, 16));

                hexValues = lstHex[20];
                spA.IsRadarDetected = spB.IsRadarDetected = (Convert.ToUInt32(hexValues, 16) == 2);

                hexValues = lstHex[21] + lstHex[22] + lstHex[23] + lstHex[24];
                spA.RadarDetectedTimeStamp = spB.RadarDetectedTimeStamp = CalcTimeStamp(spectrumElement.SysUpTime, Convert.ToUInt32(hexValues, 16));

                hexValues = lstHex[25];
                spA.IsAvailable = spB.IsAvailable = (Convert.ToUInt32(hexValues, 16) == 2);
                spA.MaxBtsRss = spB.MaxBtsRss = currentChannel[26] | unchecked((int)0xFFFFFF00);
                antAChannels.Add(spA);
                antBChannels.Add(spB);
            }
            // Both antenna lists are built in full before this block. They are then cleared and
            // refilled under a single lock on antenna A's channel list, so code that locks the
            // same list never sees one antenna updated without the other.
            lock (spectrumElement.AntenaA.Channels)
            {
                spectrumElement.AntenaA.ClearChannels();
                spectrumElement.AntenaA.AddChannelsRange(antAChannels);

                spectrumElement.AntenaB.ClearChannels();
                spectrumElement.AntenaB.AddChannelsRange(antBChannels);
            }
        }

        /// <summary>
        /// timeStamp counts hundredths of a second after sysUpTime, so 12345 adds 123.45 seconds.
        /// Zero or a negative value returns sysUpTime unchanged.
        /// </summary>
        internal static DateTime CalcTimeStamp(DateTime sysUpTime, double timeStamp)
        {
            DateTime dt = sysUpTime;
            if (timeStamp > 0)
            {
                dt = sysUpTime.AddSeconds(timeStamp / 100);
            }
            return dt;
        }

        /// <summary>
        /// Needs at least 12 bytes. Two 16-bit fields are divided by 10, so 0x03E8 = 1000 gives
        /// 100.0. Two 32-bit fields are divided by 1000 and rounded to one decimal, so 123456 gives
        /// 123.5.
        /// </summary>
        internal static SAiuDeviceData ParseAiuSectorData(byte[] resValues)
        {
            SAiuDeviceData data = new SAiuDeviceData();
            var lstHex = ParseHexToStrings(resValues);
            string hexValues = lstHex[0] + lstHex[1];
            data.SectorRelDown = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;
            hexValues = lstHex[2] + lstHex[3];
            data.SectorRelUp = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;

            hexValues = lstHex[4] + lstHex[5] + lstHex[6] + lstHex[7];
            data.TrafficDown = Math.Round(double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 1000, 1);

            hexValues = lstHex[8] + lstHex[9] + lstHex[10] + lstHex[11];
            data.TrafficUp = Math.Round(double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 1000, 1);
            
            return data;
        }

        /// <summary>
        /// Needs at least 20 bytes. Scaling matches ParseAiuSectorData, plus two 32-bit allocation
        /// fields divided by 10.
        /// </summary>
        internal static SAiuDeviceData ParseAiuLinksData(byte[] resValues)
        {
            SAiuDeviceData data = new SAiuDeviceData();
            var lstHex = ParseHexToStrings(resValues);
            string hexValues = lstHex[0] + lstHex[1];
            data.SectorRelDown = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;
            hexValues = lstHex[2] + lstHex[3];
            data.SectorRelUp = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;
            hexValues = lstHex[4] + lstHex[5] + lstHex[6] + lstHex[7];
            data.AllocRelDown = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;
            // A value above 100 loses its decimal: 1234 becomes 123.4 and is rounded to 123, while
            // 995 stays 99.5.
            if (data.AllocRelDown > 100)
            {
                data.AllocRelDown = Math.Round(data.AllocRelDown);
            }
            hexValues = lstHex[8] + lstHex[9] + lstHex[10] + lstHex[11];
            data.AllocRelUp = double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 10;

            if (data.AllocRelUp > 100)
            {
                data.AllocRelUp = Math.Round(data.AllocRelUp);
            }
            hexValues = lstHex[12] + lstHex[13] + lstHex[14] + lstHex[15];
            data.TrafficDown = Math.Round(double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 1000, 1);
            hexValues = lstHex[16] + lstHex[17] + lstHex[18] + lstHex[19];
            data.TrafficUp = Math.Round(double.Parse(Convert.ToUInt32(hexValues, 16).ToString()) / 1000, 1);

            return data;
        }

        private static Random _random = new Random();
    }
}
