/*
 * Holds the monitoring snapshot of one wireless link as seen from the local device, raising change
 * notifications through the LogoFX Model base for the link-level values. Two SiteMonitorData
 * instances carry the per-end figures for the local and remote sides. UpdateInternalData copies in
 * a full snapshot, while UpdateTxRx, UpdateRss and UpdateThroughput patch in single readings. The
 * last two use IsBtsLocal to choose which end gets the BTS or uplink values, so IsBtsLocal should
 * be set before they run.
 */
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALImpl
{
    internal class LocalDeviceMonitorData : Model, ILocalDeviceMonitorData
    {
	    #region Fields

        private string _sectorId;
	    private string _channelBw;
	    private int _currentRatio;
	    private string _frequency;
        private string _bandDescription;
	    private BLConsts.eBtsStates _linkState;

        /// <summary>
        /// These are created once in the constructor, never replaced, and exposed read-only through
        /// LocalData and RemoteData, so holders of those references see every later update.
        /// </summary>
        private readonly SiteMonitorData _localData;
        private readonly SiteMonitorData _remoteData;


	    #endregion //Fields

	    #region ILocalDeviceMonitorData Members

        /// <summary>
        /// This is a plain auto-property with no change notification, and UpdateRss and
        /// UpdateThroughput read it to decide whether the local end takes the BTS values or the CPE
        /// values.
        /// </summary>
        public bool IsBtsLocal { get; set; }

	    public string SectorId
	    {
		    get { return _sectorId; }
		    set 
            { 
                _sectorId = value;
                NotifyOfPropertyChange(() => SectorId);
            }
	    }

        public string Frequency
        {
            get { return _frequency; }
            set
            {
                _frequency = value;
                NotifyOfPropertyChange(() => Frequency);
            }
        }

        public string BandDescription
        {
            get { return _bandDescription; }
            set
            {
                _bandDescription = value;
                NotifyOfPropertyChange(() => BandDescription);
            }
        }


	    public string ChannelBw
	    {
		    get { return _channelBw; }
		    set 
            { 
                _channelBw = value;
                NotifyOfPropertyChange(() => ChannelBw);
            }
	    }

	    public int CurrentRatio
	    {
		    get { return _currentRatio; }
		    set 
            { 
                _currentRatio = value;
                NotifyOfPropertyChange(() => CurrentRatio);
            }
	    }


        public BLConsts.eBtsStates LinkState 
        {
            get { return _linkState; }
            set
            {
                _linkState = value;
                NotifyOfPropertyChange(() => LinkState);
            }
        }

        /// <summary>
        /// These location and GPS properties are plain auto-properties and raise no change
        /// notification, unlike the link fields above.
        /// </summary>
        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public double Altitude { get; set; }
        public GpsStates GpsState { get; set; }
        public ISiteMonitorData LocalData
        {
            get { return _localData; }
        }
        public ISiteMonitorData RemoteData
        {
            get { return _remoteData; }
        }

	    #endregion //ILocalDeviceMonitorData Members

        #region C'Tor


        public LocalDeviceMonitorData()
        {
            _localData = new SiteMonitorData();
            _remoteData = new SiteMonitorData();

        }
        #endregion //C'Tor

        #region Internal Methods

        /// <summary>
        /// While the current LinkState is InternalError, only the new link state is taken, so the
        /// other fields keep their last values until a snapshot arrives after the state has left
        /// InternalError.
        /// </summary>
        internal void UpdateInternalData(ILocalDeviceMonitorData data)
        {
            if (LinkState == BLConsts.eBtsStates.InternalError)
            {
                LinkState = data.LinkState;
                return;
            }
            
            SectorId = data.SectorId;
            CurrentRatio = data.CurrentRatio;
            Frequency = data.Frequency;
            ChannelBw = data.ChannelBw;
            BandDescription = data.BandDescription;
            LinkState = data.LinkState;
            GpsState = data.GpsState;
            Latitude = data.Latitude;
            Longitude = data.Longitude;
            Altitude = data.Altitude;

            // Per-end data is copied into the existing instances rather than replacing them,
            // keeping the LocalData and RemoteData references stable.
            _localData.UpdateInternalData(data.LocalData);
            _remoteData.UpdateInternalData(data.RemoteData);
        }

        /// <summary>
        /// Rates are applied only when both ends' readings are present, so this method never
        /// updates one end without the other.
        /// </summary>
        internal void UpdateTxRx(ITxRxRateExtended txRxRateLocal, ITxRxRateExtended txRxRateRemote)
        {
            if (txRxRateLocal == null || txRxRateRemote == null)
            {
                return;
            }

            _localData.RxRateBytes = txRxRateLocal.RxRateBytes;
            _localData.TxRateBytes = txRxRateLocal.TxRateBytes;
            _localData.RxRateFrames = txRxRateLocal.RxRateFrames;
            _localData.TxRateFrames = txRxRateLocal.TxRateFrames;

            _remoteData.RxRateBytes = txRxRateRemote.RxRateBytes;
            _remoteData.TxRateBytes = txRxRateRemote.TxRateBytes;
            _remoteData.RxRateFrames = txRxRateRemote.RxRateFrames;
            _remoteData.TxRateFrames = txRxRateRemote.TxRateFrames;

            _localData.RateIndex = txRxRateLocal.RateIndex;
            _remoteData.RateIndex = txRxRateRemote.RateIndex;
            
        }

        internal void UpdateRss(IRss rss)
        {
            int btsRss, cpeRss;
            // Combined RSS is floored at -95, so a reading of -100 becomes -95 while -80 passes
            // through, and the per-chain values below are not floored.
            btsRss = rss.RssBts > -95 ? rss.RssBts : -95;
            cpeRss = rss.RssCpe > -95 ? rss.RssCpe : -95;

            // With IsBtsLocal true the local end gets the BTS readings and the remote end the CPE
            // readings, and when it is false the two are swapped.
            LocalData.RssComb = IsBtsLocal ? btsRss : cpeRss;
            LocalData.RssChain1 = IsBtsLocal ? rss.RssBtsCh1 : rss.RssCpeCh1;
            LocalData.RssChain2 = IsBtsLocal ? rss.RssBtsCh2 : rss.RssCpeCh2;
			LocalData.RssChain3 = IsBtsLocal ? rss.RssBtsCh3 : rss.RssCpeCh3;

            RemoteData.RssComb = !IsBtsLocal ? btsRss : cpeRss;
            RemoteData.RssChain1 = !IsBtsLocal ? rss.RssBtsCh1 : rss.RssCpeCh1;
            RemoteData.RssChain2 = !IsBtsLocal ? rss.RssBtsCh2 : rss.RssCpeCh2;
			RemoteData.RssChain3 = !IsBtsLocal ? rss.RssBtsCh3 : rss.RssCpeCh3;
        }

        internal void UpdateThroughput(IThroughput throughput)
        {
            // When the BTS is local, local throughput is the uplink figure and remote throughput
            // the downlink figure, and otherwise the mapping is reversed.
            LocalData.Tput = IsBtsLocal ? throughput.ULThroughput : throughput.DLThroughput;
            LocalData.MaxTput = IsBtsLocal ? throughput.ULMaxThroughput : throughput.DLMaxThroughput;

            RemoteData.Tput = !IsBtsLocal ? throughput.ULThroughput : throughput.DLThroughput;
            RemoteData.MaxTput = !IsBtsLocal ? throughput.ULMaxThroughput : throughput.DLMaxThroughput;
        }

        #endregion //Internal Methods
    }
}
