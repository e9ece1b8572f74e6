/*
 * Holds one performance-monitoring record per interval and writes it as a delimited text row.
 * BasicPerfData carries the ten-column short record. MajorPerfData adds RSL, TSL, BBER and
 * capacity columns for a nineteen-column row, and CMajorPerfDataList supplies the header line that
 * matches that longer row. Each row ends with a delimiter after its last value and then a newline,
 * matching the header format.
 */
namespace WmuxDALImpl
{
    using System.Text;
    using System;
    using WmuxDALIntefaces;
    using WmuxDALCommon;
    
    public class BasicPerfData : IBasicPerfData
    {
        /// <summary>
        /// Written into rows as the bool's text, True or False.
        /// </summary>
        public bool Integrity { get; internal set; }

        public string DateAndTime { get; set; }

        public string UAS { get; internal set; }

        public string ES { get; internal set; }

        public string SES { get; internal set; }

        public string BBE { get; internal set; }

        public string RxMBytes { get; internal set; }

        public string TxMBytes { get; internal set; }

        /// <summary>
        /// Stored on the short record, but only the MajorPerfData row writes this column.
        /// </summary>
        public string CapacityThresh { get; internal set; }

        public string TrafficThresh { get; internal set; }

        public string ActiveSeconds { get; internal set; }

        public virtual string ToRawString(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            // A null string appends nothing, so a missing value leaves an empty field between
            // delimiters and the column count stays at ten.
            sb.Append(Integrity).Append(delimeter);
            sb.Append(DateAndTime).Append(delimeter);
            sb.Append(UAS).Append(delimeter);
            sb.Append(ES).Append(delimeter);
            sb.Append(SES).Append(delimeter);
            sb.Append(BBE).Append(delimeter);
            sb.Append(RxMBytes).Append(delimeter);
            sb.Append(TxMBytes).Append(delimeter);
            sb.Append(TrafficThresh).Append(delimeter);
            sb.Append(ActiveSeconds).Append(delimeter);
            sb.Append(Environment.NewLine);
            return sb.ToString();
        }

    }

    public class MajorPerfData : BasicPerfData, IMajorPerfData
    {
        public string MinRSL { get; internal set; }

        public string MaxRSL { get; internal set; }

        public string RSLThresh1 { get; internal set; }

        public string RSLThresh2 { get; internal set; }

        public string MinTSL { get; internal set; }

        public string MaxTSL { get; internal set; }

        public string TSLThresh { get; internal set; }

        public string BBERThresh { get; internal set; }

        /// <summary>
        /// Builds the whole row rather than extending the base row, because the extra columns sit
        /// in the middle. The RSL and TSL values come after BBE and before RxMBytes, and
        /// CapacityThresh comes before TrafficThresh.
        /// </summary>
        public override string ToRawString(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(Integrity).Append(delimeter);
            sb.Append(DateAndTime).Append(delimeter);
            sb.Append(UAS).Append(delimeter);
            sb.Append(ES).Append(delimeter);
            sb.Append(SES).Append(delimeter);
            sb.Append(BBE).Append(delimeter);
            sb.Append(MinRSL).Append(delimeter);
            sb.Append(MaxRSL).Append(delimeter);
            sb.Append(RSLThresh1).Append(delimeter);
            sb.Append(RSLThresh2).Append(delimeter);
            sb.Append(MinTSL).Append(delimeter);
            sb.Append(MaxTSL).Append(delimeter);
            sb.Append(TSLThresh).Append(delimeter);
            sb.Append(BBERThresh).Append(delimeter);
            sb.Append(RxMBytes).Append(delimeter);
            sb.Append(TxMBytes).Append(delimeter);
            sb.Append(CapacityThresh).Append(delimeter);
            sb.Append(TrafficThresh).Append(delimeter);
            sb.Append(ActiveSeconds).Append(delimeter);
            sb.Append(Environment.NewLine);
            return sb.ToString();
        }
    }

    public class CMajorPerfDataList : CTableDataList<IPerformanceData>
    {
        /// <summary>Header of the columns that MajorPerfData.ToRawString writes, in its order.</summary>
        public override string GetTitle(string delimeter = "\t")
        {
            // string.Join puts the delimiter only between names, so one more is appended before
            // the newline to match the trailing delimiter on every data row.
            return string.Join(delimeter, new[] { "Integrity", "Date & Time", "UAS", "ES", "SES", "BBE", "Min RSL", "Max RSL",
                "RSL Thresh 1", "RSL Thresh 2", "Min TSL", "Max TSL", "TSL Thresh", "BBER Thresh", "Rx MBytes", "Tx MBytes",
                "Capacity Thresh", "Traffic Thresh", "Active Seconds" }) + delimeter + Environment.NewLine;
        }
    }
}
