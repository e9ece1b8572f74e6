/*
 * Holds the monitoring figures for one end of a link as plain properties with no change
 * notification. Writing RateIndex decodes it into MimoMode and McsIndex, UpdateInternalData copies
 * another instance's values, and Clear resets everything to idle defaults.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALImpl
{
    internal class SiteMonitorData : ISiteMonitorData
    {
        private int _rateIndex;

        #region ISiteMonitorData Members

        public string Location { get; set; }
        public double Tput { get; set; }
        public double MaxTput { get; set; }
        public string RxRateBytes { get; set; }
        public string TxRateBytes { get; set; }
        public string RxRateFrames { get; set; }
        public string TxRateFrames { get; set; }
        public int RssComb { get; set; }
        public int RssChain1 { get; set; }
        public int RssChain2 { get; set; }
		public int RssChain3 { get; set; }
        public bool IsSgi { get; set; }

        public int RateIndex
        {
            get { return _rateIndex; }
            set
            {
                _rateIndex = value;
                UpdateRateProperties(value);
            }
        }

        public int MimoMode { get; set; }
        public int McsIndex { get; set; }

        #endregion

        #region Private Methods

        /// <summary>
        /// Only indexes of 100 or more are decoded, so 215 gives MimoMode 2 and McsIndex 15, while
        /// values below 100, including zero, leave both unchanged.
        /// </summary>
        private void UpdateRateProperties(int rateIndex)
        {
            if (rateIndex == 0 || rateIndex < 100)
            {
                return;
            }

            MimoMode = rateIndex / 100;
            McsIndex = rateIndex % 100;
        }


        #endregion //Private Methods

        #region Internal Methods

        public void UpdateInternalData(ISiteMonitorData data)
        {
            Location = data.Location;
            Tput = data.Tput;
            // A zero or negative source maximum is replaced by 750.
            MaxTput = data.MaxTput > 0 ? data.MaxTput : 750;
            RxRateBytes = data.RxRateBytes;
            TxRateBytes = data.TxRateBytes;
            RxRateFrames = data.RxRateFrames;
            TxRateFrames = data.TxRateFrames;
            RssComb = data.RssComb;
            RssChain1 = data.RssChain1;
            RssChain2 = data.RssChain2;
			RssChain3 = data.RssChain3;
            IsSgi = data.IsSgi;
            // MimoMode and McsIndex are copied after RateIndex, so the source's values overwrite
            // whatever the RateIndex setter decoded.
            RateIndex = data.RateIndex;
            MimoMode = data.MimoMode;
            McsIndex = data.McsIndex;

        }

        public void Clear()
        {
            Location = string.Empty;
            Tput = 0;
            MaxTput = 0;
            RxRateBytes = string.Empty;
            TxRateBytes = string.Empty;
            RxRateFrames = string.Empty;
            TxRateFrames = string.Empty;
			// -95 matches the floor that UpdateRss applies to combined RSS.
			RssComb = -95;
			RssChain1 = -95;
			RssChain2 = -95;
			RssChain3 = -95;
            IsSgi = false;
            // The field is written directly to skip the decode, and both decoded values are zeroed
            // explicitly next.
            _rateIndex = 0;
            MimoMode = 0;
            McsIndex = 0;
        }
        #endregion //Internal Methods
    }
}
