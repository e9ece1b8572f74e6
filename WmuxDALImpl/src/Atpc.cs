/*
 * Holds Atpc settings and status. Atpc keeps a mode, a rate and a list of rate-to-RSS entries, and
 * GetRatesRssList returns a copy of that list with every display value shifted for a given channel
 * bandwidth, using a static offset table that the first constructor call fills. AtpcHsu decodes a
 * status value, given as a decimal string, into bit fields, and its private setters raise change
 * notifications. BeRatio stores a downlink and uplink percentage pair that UpdateData sets
 * together.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class Atpc : Model, IAtpc
    {
        /// <summary>
        /// RSS offset per channel bandwidth. It is static, so the first Atpc constructor fills it
        /// and every instance shares it afterwards.
        /// </summary>
        private static Dictionary<int, int> _cbwRssMapping;
        public AtpcModes Mode { get; set; }
        public int Rate { get; set; }
        /// <summary>
        /// Starts empty. The setter is private, but the list object can still be changed through
        /// this property; GetRatesRssList works on a copy and never alters it.
        /// </summary>
        public List<IAtpcRate> RateRssList { private set; get; }

        /// <summary>
        /// Bandwidths for which GetRatesRssList drops a trailing 209 rate entry. 40 and 80 are in
        /// the offset table but not here, so their lists keep that entry.
        /// </summary>
        private readonly List<int> _non209SupportBandList = new List<int>
                                                            { 5, 7, 10, 14, 20};

        public Atpc()
        {
            RateRssList = new List<IAtpcRate>();
            // Only the first construction fills the shared table; later instances reuse it.
            if(_cbwRssMapping == null)
            {
                _cbwRssMapping = new Dictionary<int, int>
                                 {
                                     {5, -6},
                                     {10, -3},
                                     {20, 0},
                                     {40, 3},
                                     {80, 6},
                                     {7, -5},
                                     {14, -2}
                                 };
            }
        }

        /// <summary>
        /// Copies Mode and Rate only; the clone starts with its own empty RateRssList.
        /// </summary>
        public IAtpc Clone()
        {
            return new Atpc
            {
                Mode = this.Mode,
                Rate = this.Rate
            };
        }

        public void UpdateValues(AtpcModes mode, int rate)
        {
            Mode = mode;
            Rate = rate;
        }

        /// <summary>
        /// Copies RateRssList, may drop its last entry, then maps each entry to a new AtpcRate
        /// whose display value is shifted by the bandwidth offset. A bandwidth missing from the
        /// table throws KeyNotFoundException, and a DisplayRssValue that is not an integer string
        /// makes int.Parse throw. Example: channelBw 10 gives offset -3, a last entry with rate 209
        /// is removed, and an entry showing "-70" comes back as "-73".
        /// </summary>
        public List<IAtpcRate> GetRatesRssList(int channelBw)
        {
            int rssFactor = _cbwRssMapping[channelBw];
            // Working on a copy keeps RateRssList unchanged between calls made with different
            // bandwidths.
            var latsRatesList = new List<IAtpcRate>(RateRssList);
            int listMaxIndex = latsRatesList.Count - 1;
            // Remove rate 209 for ATPC Dialog (Configuration option is independent)
            if (_non209SupportBandList.Contains(channelBw))
            {
                // From 5 till 20
                if(latsRatesList.Count > 0 && latsRatesList[listMaxIndex].RateValue == 209)
                {
                    // Only the last entry is checked, so a 209 found anywhere else in the list
                    // stays. The Count test guards against index -1 when the list is empty.
                    latsRatesList.RemoveAt(listMaxIndex);
                }
            }

            return latsRatesList.Select(rate =>
                                        new AtpcRate
                                        {
                                            DisplayRssValue = (int.Parse(rate.DisplayRssValue) + rssFactor).ToString(),
                                            RateValue = rate.RateValue
                                        }).Cast<IAtpcRate>().ToList();
        }
    }

    class AtpcRate : IAtpcRate
    {
        public int RateValue { get; set; }
        public string DisplayRssValue { get; set; }
    }

    /// <summary>
    /// Status, RequiredRateAchieved and NumberOfLoweredDbs are written only by UpdateAtpcData,
    /// ClearAtpcData and the constructor.
    /// </summary>
    public class AtpcHsu : Model, IAtpcHsu
    {
        private AtpcStatuses _status;
        private bool _requiredRateAchieved;
        private int _numberOfLoweredDbs;
        private bool _supported;

        public bool Supported
        {
            get { return _supported; }
            internal set
            {
                _supported = value;
                NotifyOfPropertyChange(() => Supported);
            }
        }

        public AtpcStatuses Status
        {
            get { return _status; }
            private set
            {
                _status = value;
                NotifyOfPropertyChange(() => Status);
            }
        }

        public bool RequiredRateAchieved
        {
            get { return _requiredRateAchieved; }
            private set
            {
                _requiredRateAchieved = value;
                NotifyOfPropertyChange(() => RequiredRateAchieved);
            }
        }

        public int NumberOfLoweredDbs
        {
            get { return _numberOfLoweredDbs; }
            private set
            {
                _numberOfLoweredDbs = value;
                NotifyOfPropertyChange(() => NumberOfLoweredDbs);
            }
        }

        public string RowData { get; private set; }


        public AtpcHsu()
        {
            // A new object reports DownDisabled until data arrives.
            Status = AtpcStatuses.DownDisabled;
        }

        /// <summary>
        /// Parses data as a decimal integer and reads its binary form as eight bit fields: the top
        /// bit is Supported, the next two are Status, then one bit for RequiredRateAchieved and
        /// four for NumberOfLoweredDbs. Example: "200" is 11001000, giving Status 2,
        /// RequiredRateAchieved false and 8 lowered dBs. Because base-2 output has no leading
        /// zeros, it has exactly eight characters only for values 128 to 255. Any other number
        /// leaves every field except RowData unchanged.
        /// </summary>
        public void UpdateAtpcData(string data)
        {
            // RowData keeps the raw input even when the input cannot be decoded.
            RowData = data;

            // Null, empty and "0" all mean not supported.
            if (string.IsNullOrEmpty(data) || data.Equals("0"))
            {
                Supported = false;
                Status = AtpcStatuses.DownDisabled;

                return;
            }

            try
            {
                string trasnsformedData = Convert.ToString(Convert.ToInt32(data, 10), 2);
                if (trasnsformedData.Length == 8)
                {
                    Supported = Convert.ToInt32(trasnsformedData.Substring(0, 1), 2) == 1;
                    if (!Supported)
                    {
                        return;
                    }
                    Status = (AtpcStatuses)Convert.ToInt32(trasnsformedData.Substring(1, 2), 2);
                    RequiredRateAchieved = Convert.ToInt32(trasnsformedData.Substring(3, 1), 2) == 1;
                    NumberOfLoweredDbs = Convert.ToInt32(trasnsformedData.Substring(4, 4), 2);
                }
            }
            catch (Exception ex)
            {
                // A non-numeric or out-of-range string throws in Convert.ToInt32 and ends here,
                // where it is treated like "0".
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                //Set to default not supported case   (Zero)
                Supported = false;
                Status = AtpcStatuses.DownDisabled;
            }
        }

        /// <summary>
        /// Resets Status only; Supported and the other decoded fields keep their last values.
        /// </summary>
        public void ClearAtpcData()
        {
            Status = AtpcStatuses.DownDisabled;
        }
    }

    [DataContract(Name = "BeRatio", Namespace = "")]
    public class BeRatio : Model, IBeRatio
    {
        [DataMember]
        public int UplinkPercentage { get; private set; }
        [DataMember]
        public int DownlinkPercentage { get; private set; }

        /// <summary>
        /// Arguments come downlink first. The auto-properties raise no notification of their own,
        /// so listeners learn of the new values only through NotifyOfPropertiesChange.
        /// </summary>
        internal void UpdateData(int downlink, int uplink)
        {
            UplinkPercentage = uplink;
            DownlinkPercentage = downlink;
            NotifyOfPropertiesChange();
        }
    }
}
