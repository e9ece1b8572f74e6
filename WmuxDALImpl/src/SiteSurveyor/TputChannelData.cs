/*
 * Holds throughput and combined-RSS statistics for one frequency, each kept for the local and the
 * remote end, and presents them as "local / remote" strings. CalculateAndSaveResult fills every
 * figure from a batch of monitor samples, splits the samples into HBS and HSU sides, and then sets
 * SamplesCount and IsSync. The link strings stay empty until IsSync is true, and CompareTo orders
 * channels by the sum of local and remote maximum throughput.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl.Fta.Data;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALImpl.SiteSurveyor
{
    class TputChannelData : ITputChannelData
    {
        public TputChannelData(int frequency)
        {
            Frequency = frequency;
            MeasuringHbs = new MeasuringData();
            MeasuringHsu = new MeasuringData();
            // Only the two maximum RSS values start at -95; the minimums, sums and averages stay
            // at zero until a result is calculated.
            MaxRss = -95;
            MaxRssRemote = -95;
        }

        #region ITputChannelData

        #region Properties

        public bool IsSync { get; set; }

        public int MaxRss { get; set; }
        public int MinRss { get; set; }
        public int SumRss { get; set; }
        public double AverageRss { get; set; }

        public double MaxTput { get; set; }
        public double MinTput { get; set; }
        public double SumTput { get; set; }
        public double AverageTput { get; set; }

        public int MaxRssRemote { get; set; }
        public int MinRssRemote { get; set; }
        public int SumRssRemote { get; set; }
        public double AverageRssRemote { get; set; }

        public double MaxTputRemote { get; set; }
        public double MinTputRemote { get; set; }
        public double SumTputRemote { get; set; }
        public double AverageTputRemote { get; set; }

        public int SamplesCount { get; set; }

        public int Frequency { get; set; }
        #endregion

        #region Link numbers

        public string RssMaxLink
        {
            get
            {
                // Every Link getter in this region returns an empty string until IsSync has been
                // set, and otherwise formats the local value and then the remote one, e.g. "-60 /
                // -62".
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", MaxRss, MaxRssRemote);
            }
        }

        public string RssMinLink
        {
            get
            {
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", MinRss, MinRssRemote);
            }
        }

        public string RssAvgLink
        {
            get
            {
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", AverageRss, AverageRssRemote);
            }
        }

        public string TputMaxLink
        {
            get
            {
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", MaxTput, MaxTputRemote);
            }
        }

        public string TputMinLink
        {
            get
            {
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", MinTput, MinTputRemote);
            }
        }

        public string TputAvgLink
        {
            get
            {
                if (!IsSync) return String.Empty;
                return String.Format("{0} / {1}", AverageTput, AverageTputRemote);
            }
        }

        #endregion

        public IMeasuringData MeasuringHbs { get; set; }
        public IMeasuringData MeasuringHsu { get; set; }

        /// <summary>
        /// Orders by MaxTput + MaxTputRemote in ascending order: for this 10 + 20 = 30 against
        /// other's 50 the result is -1, so this sorts first. Equal sums are decided by exact double
        /// equality.
        /// </summary>
        public int CompareTo(ITputChannelData other)
        {
            if (other.MaxTputRemote + other.MaxTput > MaxTputRemote + MaxTput) return -1;
            if (other.MaxTputRemote + other.MaxTput == MaxTputRemote + MaxTput) return 0;
            return 1;
        }
        #endregion

        public void CalculateAndSaveResult(List<ILocalDeviceMonitorData> validMonitorData)
        {
            try
            {
                // Enumerable Max, Min and Average throw on an empty list; the exception is logged
                // below, and any fields assigned before the throw keep their new values.
                MaxTput = validMonitorData.Max(a => a.LocalData.Tput);
                MinTput = validMonitorData.Min(a => a.LocalData.Tput);
                AverageTput = validMonitorData.Average(a => a.LocalData.Tput);

                MaxTputRemote = validMonitorData.Max(a => a.RemoteData.Tput);
                MinTputRemote = validMonitorData.Min(a => a.RemoteData.Tput);
                AverageTputRemote = validMonitorData.Average(a => a.RemoteData.Tput);


                MaxRss = validMonitorData.Max(a => a.LocalData.RssComb);
                MinRss = validMonitorData.Min(a => a.LocalData.RssComb);
                AverageRss = validMonitorData.Average(a => a.LocalData.RssComb);

                MaxRssRemote = validMonitorData.Max(a => a.RemoteData.RssComb);
                MinRssRemote = validMonitorData.Min(a => a.RemoteData.RssComb);
                AverageRssRemote = validMonitorData.Average(a => a.RemoteData.RssComb);


                // The first sample decides for the whole batch which side is HBS. If it reports
                // the BTS as local, the local data of every sample goes to HBS and the remote data
                // to HSU; otherwise it is the other way round.
                var isHbsLocal = validMonitorData[0].IsBtsLocal;
                var hbs = validMonitorData.Select(a => isHbsLocal ? a.LocalData : a.RemoteData).ToList();
                var hsu = validMonitorData.Select(a => isHbsLocal ? a.RemoteData : a.LocalData).ToList();

                MeasuringData.GenerateMeasuringData(MeasuringHbs, hbs);
                MeasuringData.GenerateMeasuringData(MeasuringHsu, hsu);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            // This runs even after a logged exception, so an empty list still ends with
            // SamplesCount 0 and IsSync true, and the link strings then show the previous or
            // initial values.
            SamplesCount = validMonitorData.Count;
            IsSync = true;
        }
    }
}
