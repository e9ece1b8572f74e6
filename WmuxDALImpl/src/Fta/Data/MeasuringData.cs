/*
 * Summarises a run of site-monitor samples into one measurement record. GenerateMeasuringData
 * writes the minimum, maximum, average and standard deviation of throughput and combined signal
 * strength into a caller-supplied IMeasuringData, along with per-chain signal figures, and copies
 * the link settings from the first sample.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.SiteSurveyor;
using BraveRo.Extentions;

namespace WmuxDALImpl.Fta.Data
{
    public class MeasuringData : IMeasuringData
    {
        public int MimoMode { get; set; }
        public int McsIndex { get; set; }
        public double TputMin { get; set; }
        public double TputMax { get; set; }
        public double TputAvg { get; set; }
        public int RssCombMin { get; set; }
        public int RssCombMax { get; set; }
        public double RssCombAvg { get; set; }
        public int RssMinChain1 { get; set; }
        public int RssMaxChain1 { get; set; }
        public double RssAvgChain1 { get; set; }
        public int RssMinChain2 { get; set; }
        public int RssMaxChain2 { get; set; }
        public double RssAvgChain2 { get; set; }
        public int RssMinChain3 { get; set; }
        public int RssMaxChain3 { get; set; }
        public double RssAvgChain3 { get; set; }
        public bool GuardInterval { get; set; }
        public double TputStdev { get; set; }
        public double RssStdev { get; set; }

        /// <summary>
        /// Fills the object it is given rather than returning a new one. The sample list is only
        /// read.
        /// </summary>
        public static void GenerateMeasuringData(IMeasuringData measuring, List<ISiteMonitorData> outputData)
        {
            try
            {
                // On an empty or null list, one of the aggregates or the outputData[0] read
                // throws. The catch logs it, so the properties assigned before the throw keep
                // their new values and the rest keep their old ones.
                measuring.TputMin = outputData.Min(a => a.Tput);
                measuring.TputMax = outputData.Max(a => a.Tput);
                measuring.TputAvg = outputData.Average(a => a.Tput);
                measuring.RssCombMin = outputData.Min(a => a.RssComb);
                measuring.RssCombMax = outputData.Max(a => a.RssComb);
                // Signal averages are rounded to one decimal with Math.Round's default
                // round-half-to-even, so an average of -65.25 is stored as -65.2. The throughput
                // average is stored unrounded.
                measuring.RssCombAvg = Math.Round(outputData.Average(a => a.RssComb), 1);
                measuring.RssMaxChain1 = outputData.Max(a => a.RssChain1);
                measuring.RssMinChain1 = outputData.Min(a => a.RssChain1);
                measuring.RssAvgChain1 = Math.Round(outputData.Average(a => a.RssChain1), 1);
                measuring.RssMaxChain2 = outputData.Max(a => a.RssChain2);
                measuring.RssMinChain2 = outputData.Min(a => a.RssChain2);
                measuring.RssAvgChain2 = Math.Round(outputData.Average(a => a.RssChain2), 1);
                measuring.RssMaxChain3 = outputData.Max(a => a.RssChain3);
                measuring.RssMinChain3 = outputData.Min(a => a.RssChain3);
                measuring.RssAvgChain3 = Math.Round(outputData.Average(a => a.RssChain3), 1);
                measuring.TputStdev = outputData.StdDev(a => a.Tput);
                measuring.RssStdev = outputData.StdDev(a => a.RssComb);
                // MCS index, guard interval and MIMO mode come from the first sample only, so a
                // run whose samples change these settings reports its starting values.
                measuring.McsIndex = outputData[0].McsIndex;
                measuring.GuardInterval = outputData[0].IsSgi;
                measuring.MimoMode = outputData[0].MimoMode;
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
