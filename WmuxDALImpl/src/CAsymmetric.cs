/*
 * Holds the asymmetric ratio settings and checks them against limits that depend on channel
 * bandwidth. Each ratio setter rounds the incoming value with GlobalMethods.GetRounded, using a
 * different rounding mode per property, and then notifies. Two dictionaries hold each bandwidth's
 * minimum and maximum supported ratio. GetMinBound and GetMaxBound narrow these to one shared
 * range, while GetWarningMessage and GetAlert name the bandwidths that a proposed ratio would
 * violate.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract]
    public class CAsymmetric : LogoFX.Data.Model, IAsymmetric
    {
        /// <summary>
        /// GetAlert compares the stored CurrentRatio with this value to choose between its two
        /// message families.
        /// </summary>
        const int DEFAULT_RATIO = 500;
        public CAsymmetric()
        {
            MinSupportedRatioPerCbw = new Dictionary<int, int>();
            MaxSupportedRatioPerCbw = new Dictionary<int, int>();
        }

        #region New Methods
        /// <summary>
        /// The DataMember sits on the property, so deserialization also passes through the setter,
        /// which rounds and notifies.
        /// </summary>
        [DataMember]
        public int CurrentRatio
        {
            get { return m_current; }
            set
            {
                m_current = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.FlexibleTDD);
                OnPropertyChanged(()=>CurrentRatio);
            }
        }

        [DataMember]
        public int DesiredRatio
        {
            get{ return m_desired; }
            set
            {
                m_desired = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.FlexibleTDD);
                OnPropertyChanged(() => DesiredRatio);
            }
        }

        [DataMember]
        public int MaxTxRatio
        {
            get{ return m_maxTxRatio; }
            set
            {
                m_maxTxRatio = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.Slots);
                OnPropertyChanged(() => MaxTxRatio);
            }
        }

        [DataMember]
        public int  MinTxRatio
        {
            get{ return m_minTxRatio; }
            set
            {
                m_minTxRatio = GlobalMethods.GetRounded(value, GlobalMethods.eRoundTypes.Strict);
                OnPropertyChanged(() => MinTxRatio);
            }
        }

        /// <summary>
        /// Both dictionaries are keyed by bandwidth, the same key GetAffectedCbw prints with the
        /// MHz unit. They are serialized even though they are internal.
        /// </summary>
        [DataMember]
        internal Dictionary<int, int> MinSupportedRatioPerCbw { get; set; }

        [DataMember]
        internal Dictionary<int, int> MaxSupportedRatioPerCbw { get; set; }

        /// <summary>
        /// The ratios are assigned through their setters, so they are rounded again. The two limit
        /// dictionaries are shared with the original rather than copied, so later changes to one
        /// object's limits appear in the other.
        /// </summary>
        public IAsymmetric Clone()
        {
            return new CAsymmetric()
            {
                CurrentRatio = this.CurrentRatio,
                DesiredRatio = this.DesiredRatio,
                MaxTxRatio = this.MaxTxRatio,
                MinTxRatio = this.MinTxRatio,
                MinSupportedRatioPerCbw = this.MinSupportedRatioPerCbw,
                MaxSupportedRatioPerCbw = this.MaxSupportedRatioPerCbw,
            };
        }

        /// <summary>
        /// Returns the largest per-bandwidth minimum, the lowest ratio every bandwidth accepts. For
        /// example, {5:300, 10:350} gives 350. An empty dictionary gives 0.
        /// </summary>
        public int GetMinBound()
        {
            if (MinSupportedRatioPerCbw.Count == 0) return 0;

            int minVal = 0;
            MinSupportedRatioPerCbw.Values.ForEach(a =>
                {
                    minVal = minVal < a ? a : minVal;
                });
            return minVal;
        }

        /// <summary>
        /// Returns the smallest per-bandwidth maximum. For example, {5:700, 10:650} gives 650. An
        /// empty dictionary returns 0 rather than Int32.MaxValue.
        /// </summary>
        public int GetMaxBound()
        {
            if (MaxSupportedRatioPerCbw.Count == 0) return 0;

            int maxVal = Int32.MaxValue;
            MaxSupportedRatioPerCbw.Values.ForEach(a =>
            {
                maxVal = maxVal > a ? a : maxVal;
            });
            return maxVal;
        }

        /// <summary>
        /// Lists every bandwidth whose [min, max] range excludes the value. For example, with
        /// violations at 10 and 20 the result is "10" + unit + ", 20" + unit. It returns empty when
        /// either dictionary is empty or their counts differ, the second case after logging. A key
        /// missing from the min dictionary throws, which is caught and logged, leaving only the
        /// entries gathered so far.
        /// </summary>
        private string GetAffectedCbw(int current)
        {
            if (MaxSupportedRatioPerCbw.Count == 0 || MinSupportedRatioPerCbw.Count == 0) return string.Empty;

            if (MaxSupportedRatioPerCbw.Count != MinSupportedRatioPerCbw.Count)
            {
                ErrorLogger.addToLog("CAsymmetric::GetWarningMessage\n", "Incorrect Number of min and max limits per CBW.\n");
                return string.Empty;
            }

            string message = string.Empty;
            try
            {
                MaxSupportedRatioPerCbw.Keys.ForEach(a =>
                {
                    if (current < MinSupportedRatioPerCbw[a] || current > MaxSupportedRatioPerCbw[a])
                    {
                        // A comma separator is added only once some text exists, and the MHz unit
                        // follows every bandwidth.
                        message = message.Equals(string.Empty) ? message + a : message + ", " + a;
                        message += GlobalResource.genTxtMHzUnits;
                    }
                });
            }
            catch(Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }

            return message;
        }

        /// <summary>
        /// Returns the formatted out-of-limits warning, or an empty string when the value fits
        /// every bandwidth's range.
        /// </summary>
        public string GetWarningMessage(int current)
        {
            string cbwMessage = GetAffectedCbw(current);
            return !cbwMessage.Equals(string.Empty) ? string.Format(GlobalResource.atddCbwOutOfLimits, cbwMessage) : string.Empty;
        }

        /// <summary>
        /// Picks one of four resource texts. The first choice depends on whether the stored
        /// CurrentRatio, not the proposed currentVal, equals DEFAULT_RATIO. The second depends on
        /// whether currentVal falls outside any bandwidth's limits, and if so the affected
        /// bandwidths are inserted into the text.
        /// </summary>
        public string GetAlert(int currentVal)
        {
            string cbwMessage = string.Empty;
            string message    = string.Empty;

            cbwMessage = GetAffectedCbw(currentVal);
            if (CurrentRatio == DEFAULT_RATIO)
            {
                message = string.IsNullOrEmpty(cbwMessage) ? GlobalResource.atddAlertRatioChangedWillStopTdm : 
                    string.Format(GlobalResource.atddAlertRatioChangedWillDisableOtherCbwAndTdm, cbwMessage);
            }
            else
            {
                message = string.IsNullOrEmpty(cbwMessage) ? GlobalResource.atddAlertRatioChanged :
                   string.Format(GlobalResource.atddAlertRatioChangedWillDisableOtherCbw, cbwMessage);
            }
             return message;
        }
        #endregion
        #region Members
        int m_current;
        int m_desired;
        int m_maxTxRatio;
        int m_minTxRatio;
        
        #endregion
    }
}
