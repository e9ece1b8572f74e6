/*
 * Supplies column-header text for performance-monitoring tables, both as bindable properties and
 * as one delimited line. Fixed headers are constant strings. Six threshold headers embed values
 * that UpdateTitle copies from an IThresholds, raising a property-change notification for each.
 * TitleToString then builds either the full or the short header row from the current property
 * values. Calling TitleToString before UpdateTitle still works: the unset thresholds print as an
 * empty slot or as 0.0. CPmSectorTitleProvider adds nothing, so it produces the same output.
 */
namespace WmuxDALImpl
{
    using System;
    using System.Linq;
    using System.Text;
    using System.Linq.Expressions;
    using LogoFX.Data;
    using WmuxDALIntefaces;

    public class CPmTitleProvider : Model, IPmTitleProvider
    {
        /// <summary>
        /// Buffer reused by every TitleToString call. It is cleared at the start of each call, and
        /// the returned string is a separate copy, so later calls do not change an earlier result.
        /// </summary>
        protected readonly StringBuilder _sb = new StringBuilder();

        /// <summary>
        /// Raw threshold text as received from IThresholds, kept unformatted; the matching
        /// properties below add units and scaling when read. These fields stay null until
        /// UpdateTitle runs.
        /// </summary>
        protected string _rslThresh1;
        protected string _rslThresh2;
        protected string _tslThresh;
        protected string _bberThresh;
        protected string _capacityThresh;
        protected string _trafficThresh;
        
        public string Integrity
        {
            get
            {
                return "Integrity";
            }
        }

        public string DateAndTime
        {
            get
            {
                return "Date & Time";
            }
        }

        public string UAS
        {
            get
            {
                return "UAS";
            }
        }

        public string ES
        {
            get
            {
                return "ES";
            }
        }

        public string SES
        {
            get
            {
                return "SES";
            }
        }

        public string BBE
        {
            get
            {
                return "BBE";
            }
        }

        public string MinRSL
        {
            get
            {
                return "Min RSL (dBm)";
            }
        }

        public string MaxRSL
        {
            get
            {
                return "Max RSL (dBm)";
            }
        }

        public string RSLThresh1
        {
            get
            {
                // Null or empty threshold text leaves the value slot blank, giving "RSL Thresh 1 (
                // dBm)"; a value of -70 gives "RSL Thresh 1 (-70 dBm)".
                return String.Format("RSL Thresh 1 ({0} dBm)", _rslThresh1);
            }
            // Setters are private, so thresholds change only through UpdateTitle, and each set
            // raises a change notification for this property so bound headers refresh.
            private set
            {
                _rslThresh1 = value;
                OnPropertyChanged(() => RSLThresh1);
            }
        }


        public string RSLThresh2
        {
            get
            {
                return String.Format("RSL Thresh 2 ({0} dBm)", _rslThresh2);
            }
            private set
            {
                _rslThresh2 = value;
                OnPropertyChanged(() => RSLThresh2);
            }
        }

        public string MinTSL
        {
            get
            {
                return "Min TSL (dBm)";
            }
        }

        public string MaxTSL
        {
            get
            {
                return "Max TSL (dBm)";
            }
        }

        public string TSLThresh
        {
            get
            {
                return String.Format("TSL Thresh ({0} dBm)", _tslThresh);
            }
            private set
            {
                _tslThresh = value;
                OnPropertyChanged(() => TSLThresh);
            }
        }
        
        public string BBERThresh
        {
            get
            {
                // Empty text counts as 0. Any other text goes through Double.Parse with the
                // current culture and throws FormatException if it is not a number.
                double berThreh = String.IsNullOrEmpty(_bberThresh) ? 0d : Double.Parse(_bberThresh);
                // The stored value is in tenths of a percent: "25" becomes 2.5 and prints as "BBER
                // Thresh (2.5 %)".
                return String.Format("BBER Thresh ({0:0.0} %)", berThreh / 10);
            }
            private set
            {
                _bberThresh = value;
                OnPropertyChanged(() => BBERThresh);
            }
        }

        public string RxMBytes
        {
            get
            {
                return "Rx MBytes";
            }
        }

        public string TxMBytes
        {
            get
            {
                return "Tx MBytes";
            }
        }

        public string CapacityThresh
        {
            get
            {
                double capThresh = String.IsNullOrEmpty(_capacityThresh) ? 0d : Double.Parse(_capacityThresh);
                // The value is divided by 1000 and printed with one decimal: "150000" gives "Below
                // Capacity Thresh (150.0 Mbps)".
                return String.Format("Below Capacity Thresh ({0:0.0} Mbps)", capThresh / 1000);
            }
            private set
            {
                _capacityThresh = value;
                OnPropertyChanged(() => CapacityThresh);
            }
        }

        public string TrafficThresh
        {
            get
            {
                double trafficThresh = String.IsNullOrEmpty(_trafficThresh) ? 0d : Double.Parse(_trafficThresh);
                // Same scaling as CapacityThresh: "50000" gives "Above Traffic Thresh (50.0
                // Mbps)", and empty text gives 0.0.
                return String.Format("Above Traffic Thresh ({0:0.0} Mbps)", trafficThresh / 1000);
            }
            private set
            {
                _trafficThresh = value;
                OnPropertyChanged(() => TrafficThresh);
            }
        }

        public string ActiveSeconds
        {
            get
            {
                return "Active Seconds";
            }
        }

        public void UpdateTitle(IThresholds thresh)
        {
            // Null thresholds are stored as empty strings, so the numeric headers read 0.0 and the
            // dBm headers show an empty value. A null thresh argument throws
            // NullReferenceException here, before any field is changed.
            RSLThresh1 = thresh.RslThresh_1 ?? String.Empty;
            RSLThresh2 = thresh.RslThresh_2 ?? String.Empty;
            TSLThresh = thresh.TslThresh ?? String.Empty;
            BBERThresh = thresh.BberThresh ?? String.Empty;
            CapacityThresh = thresh.CapacityThresh ?? String.Empty;
            TrafficThresh = thresh.TrafficThresh ?? String.Empty;
            // A further, general change notification follows once all six values are in place.
            NotifyOfPropertiesChange();
        }

        public virtual string TitleToString(bool foolTable, string delimiter = "\t")
        {
            _sb.Clear();
            // The full layout has eighteen headers: the short columns plus RSL and TSL min, max
            // and thresholds, and the BBER and capacity thresholds, ending with TrafficThresh. The
            // short layout has ten headers in the same order as BasicPerfData.ToRawString.
            if (foolTable)
            {
                _sb.Append(Integrity).Append(delimiter);
                _sb.Append(DateAndTime).Append(delimiter);
                _sb.Append(UAS).Append(delimiter);
                _sb.Append(ES).Append(delimiter);
                _sb.Append(SES).Append(delimiter);
                _sb.Append(BBE).Append(delimiter);
                _sb.Append(MinRSL).Append(delimiter);
                _sb.Append(MaxRSL).Append(delimiter);
                _sb.Append(RSLThresh1).Append(delimiter);
                _sb.Append(RSLThresh2).Append(delimiter);
                _sb.Append(MinTSL).Append(delimiter);
                _sb.Append(MaxTSL).Append(delimiter);
                _sb.Append(TSLThresh).Append(delimiter);
                _sb.Append(BBERThresh).Append(delimiter);
                _sb.Append(RxMBytes).Append(delimiter);
                _sb.Append(TxMBytes).Append(delimiter);
                _sb.Append(CapacityThresh).Append(delimiter);
                _sb.Append(TrafficThresh).Append(delimiter);
            }
            else
            {
                _sb.Append(Integrity).Append(delimiter);
                _sb.Append(DateAndTime).Append(delimiter);
                _sb.Append(UAS).Append(delimiter);
                _sb.Append(ES).Append(delimiter);
                _sb.Append(SES).Append(delimiter);
                _sb.Append(BBE).Append(delimiter);
                _sb.Append(RxMBytes).Append(delimiter);
                _sb.Append(TxMBytes).Append(delimiter);
                _sb.Append(TrafficThresh).Append(delimiter);
                _sb.Append(ActiveSeconds).Append(delimiter);
            }

            // Every header, including the last, is followed by the delimiter before the newline is
            // added.
            _sb.Append(Environment.NewLine);
            return _sb.ToString();
        }
    }

    public class CPmSectorTitleProvider : CPmTitleProvider
    {

    }
}
