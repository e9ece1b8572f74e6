/*
 * Per-channel throughput test data: max, min, sum and average of RSS and throughput for the local
 * and remote ends, a sample count, a frequency, read-only text summaries of the link, and HBS and
 * HSU measurement records. CalculateAndSaveResult takes the valid monitor samples.
 */
using System;
using System.Collections.Generic;
using WmuxDALIntefaces.Fta.Data;

namespace WmuxDALIntefaces.SiteSurveyor
{
    /// <summary>
    /// Comparable to other channel data, so a List of channels can be sorted with Sort.
    /// </summary>
    public interface ITputChannelData : IComparable<ITputChannelData>
    {
      bool IsSync { get; set; }
      int MaxRss { get; set; }
      int MinRss { get; set; }
      /// <summary>
      /// Sum and count fields hold what an average needs. For example, SumRss -181 with
      /// SamplesCount 3 would give -60.33, kept whole only because AverageRss is a double.
      /// </summary>
      int SumRss { get; set; }
      double AverageRss { get; set; }

      double MaxTput { get; set; }
      double MinTput { get; set; }
      double SumTput { get; set; }
      double AverageTput { get; set; }

      int MaxRssRemote { get; set; }
      int MinRssRemote { get; set; }
      int SumRssRemote { get; set; }
      double AverageRssRemote { get; set; }

      double MaxTputRemote { get; set; }
      double MinTputRemote { get; set; }
      double SumTputRemote { get; set; }
      double AverageTputRemote { get; set; }

      int SamplesCount { get; set; }
      /// <summary>
      /// Frequency is an int here, while ILocalDeviceMonitorData keeps it as text.
      /// </summary>
      int Frequency { get; set; }

      string RssMaxLink { get; }
      string RssMinLink { get; }
      string RssAvgLink { get; }
      string TputMaxLink { get; }
      string TputMinLink { get; }
      string TputAvgLink { get; }

      IMeasuringData MeasuringHbs { get; set; }
      IMeasuringData MeasuringHsu { get; set; }

      /// <summary>
      /// Takes only the samples the caller considers valid. Filtering happens before this call.
      /// </summary>
      void CalculateAndSaveResult(List<ILocalDeviceMonitorData> validMonitorData);
    }
}
