/*
 * Runs a throughput test over a list of candidate channels one at a time and reports the best one
 * to the parent page. StartFinalTputMeasuring resets state, subscribes to device monitor updates
 * and calls PerformBestChannelSearch. That method passes itself to PerformTputTest as the
 * completion callback, so each finished test calls it again. Each time, it reads the previous
 * channel's result, keeps it if it is synced and beats the best so far, then tests the next
 * channel. Once the index reaches the list count, it unsubscribes and hands the best channel,
 * possibly null, to the parent, while monitor events feed the live gauges throughout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;
namespace VelmeVan.Surveyor.ViewModels
{
    public class FtaTputTestControlViewModel : ObjectViewModel
    {
        #region members
        /// <summary>
        /// Passed as the step argument of every PerformTputTest call.
        /// </summary>
        private const int DEFAULT_TEST_STEP = 5;
        private const int NUMBER_OF_SAMPLES_FOR_BEST_FREQ = 120;
        private readonly SiteSurveyPageViewModel _parent;
        private readonly ISiteSurveyor _siteSurveyor;

        
        /// <summary>
        /// Candidate channels in test order, as given to StartFinalTputMeasuring.
        /// </summary>
        private List<ITputChannelData> _bestChannelList;
        /// <summary>
        /// Index of the next channel to test; once it equals the list count, the run ends.
        /// </summary>
        private int _channelIndex;

        private double _downLinkTput;
        private double _upLinkTput;
        private double _aggregatedTput;
        int _downLinkTputMaxVal;
        int _upLinkTputMaxVal;
        int _aggregatedTputMaxVal;
        int _downLinkTputTarget;
        int _upLinkTputTarget;
        int _aggregatedTputTarget;
        private readonly IFtaConfigHelper _configHelper;

        /// <summary>
        /// Best synced result so far; null until one is seen, and passed to the parent as it is if
        /// none was found.
        /// </summary>
        private ITputChannelData _maxTputCahnnel;
        private string _testingFreq;
        #endregion

        #region Props
        public string TestingFreq
        {
            get { return _testingFreq; }
            set
            {
                _testingFreq = value;
                NotifyOfPropertyChange(() => TestingFreq);
            }
        }

        double _currentAggTuputArrow;
        public double CurrentAggTuputArrow
        {
            get { return _currentAggTuputArrow; }
            set
            {
                _currentAggTuputArrow = value;
                NotifyOfPropertyChange(() => CurrentAggTuputArrow);
            }
        }

        public double DownLinkTput
        {
            get { return _downLinkTput; }
            set
            {
                _downLinkTput = value;
                NotifyOfPropertyChange(() => DownLinkTput);
            }
        }
        public double UpLinkTput
        {
            get { return _upLinkTput; }
            set
            {
                _upLinkTput = value;
                NotifyOfPropertyChange(() => UpLinkTput);
            }
        }
        public double AggregatedTput
        {
            get { return _aggregatedTput; }
            set
            {
                _aggregatedTput = value;
                NotifyOfPropertyChange(() => AggregatedTput);
            }
        }
        public int DownLinkTputMaxVal
        {
            get { return _downLinkTputMaxVal; }
            set
            {
                _downLinkTputMaxVal = value;
                NotifyOfPropertyChange(() => DownLinkTputMaxVal);
            }
        }
        public int UpLinkTputMaxVal
        {
            get { return _upLinkTputMaxVal; }
            set
            {
                _upLinkTputMaxVal = value;
                NotifyOfPropertyChange(() => UpLinkTputMaxVal);
            }
        }
        public int AggregatedTputMaxVal
        {
            get { return _aggregatedTputMaxVal; }
            private set
            {
                _aggregatedTputMaxVal = value;
                NotifyOfPropertyChange(() => AggregatedTputMaxVal);
            }
        }
        public int DownLinkTputTarget
        {
            get { return _downLinkTputTarget; }
            set
            {
                _downLinkTputTarget = value;
                NotifyOfPropertyChange(() => DownLinkTputTarget);
            }
        }
        public int UpLinkTputTarget
        {
            get { return _upLinkTputTarget; }
            set
            {
                _upLinkTputTarget = value;
                NotifyOfPropertyChange(() => UpLinkTputTarget);
            }
        }
        public int AggregatedTputTarget
        {
            get { return _aggregatedTputTarget; }
            set
            {
                _aggregatedTputTarget = value;
                NotifyOfPropertyChange(() => AggregatedTputTarget);
            }
        }

        private double _currentFreq;
        public double CurrentFreq
        {
            get { return _currentFreq; }
            set
            {
                _currentFreq = value;
                NotifyOfPropertyChange(() => CurrentFreq);
            }
        }

        /// <summary>
        /// Set at each start and read by the monitor handler to tell whether a test is running.
        /// </summary>
        private ISiteSurveyor _surveyor;
        #endregion

        #region Constructor
        public FtaTputTestControlViewModel(SiteSurveyPageViewModel parent)
        {
            _parent = parent;
            _siteSurveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            _configHelper = IoC.Get<IDataAccess>().FtaController.ConfigHelper;

            // Fixed gauge ceilings for each direction; the aggregated ceiling comes from the
            // shared data service.
            DownLinkTputMaxVal = 300;
            UpLinkTputMaxVal = 300;

            AggregatedTputMaxVal = IoC.Get<IFtaSharedDataService>().MaximalAggTput;
            // Each target is rounded separately before adding: 10.4 and 20.6 give 10 + 21 = 31.
            AggregatedTputTarget = (int)Math.Round(_configHelper.DownlinkTarget) + (int)Math.Round(_configHelper.UpLinkTarget);
        }
        #endregion

        #region Public Methods
        internal void StartFinalTputMeasuring(List<ITputChannelData> bestChannels)
        {
            _channelIndex = 0;
            _maxTputCahnnel = null;

            // Each start adds a handler, and FinishChannelTputTest or ClearData removes one, so
            // every start must be matched by one of them.
            IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated += OnMoitorDataUpdated;
            _surveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            DownLinkTputTarget = (int)Math.Round(_configHelper.DownlinkTarget);
            UpLinkTputTarget = (int)Math.Round(_configHelper.UpLinkTarget);
            // The arrow rests at the combined target until the first live reading moves it.
            CurrentAggTuputArrow = DownLinkTputTarget + UpLinkTputTarget;

            _bestChannelList = bestChannels;
            PerformBestChannelSearch();
        }

        private void OnMoitorDataUpdated(ILocalDeviceMonitorData localDeviceMonitorData)
        {
            // Readings that arrive while no test is running are ignored and leave the gauges at
            // their last values.
            if (_surveyor.IsTestInProcess)
            {
                // Downlink is taken from the remote side's reported throughput and uplink from the
                // local side's.
                DownLinkTput = localDeviceMonitorData.RemoteData.Tput;
                UpLinkTput = localDeviceMonitorData.LocalData.Tput;
                AggregatedTput = DownLinkTput+UpLinkTput;
                CurrentAggTuputArrow = AggregatedTput;
            }
        }

        private void PerformBestChannelSearch()
        {
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: Enter PerformBestChannelSearch", "",LogLevel.info);
            ITputChannelData bestTputChannel = null;
            // On the first call the index is 0, so no result is read; after that, only the first
            // entry of TputTestData is taken as the result of the channel just tested.
            if (_siteSurveyor.TputTestData.Any() && _channelIndex > 0)
            {
                bestTputChannel = _siteSurveyor.TputTestData[0];
            }

            if (bestTputChannel != null && bestTputChannel.IsSync)
            {
                ErrorLogger.addToLog("WinTouch TputBugInvestigation: New Best channel was set", "",LogLevel.info);
                // The candidate replaces the best only when the current best's CompareTo returns
                // exactly -1 against it, so an equal result keeps the earlier channel.
                if (_maxTputCahnnel == null || _maxTputCahnnel.CompareTo(bestTputChannel) == -1)
                {
                    _maxTputCahnnel = bestTputChannel;
                }
            }


            // Example with three channels: the calls at index 0, 1 and 2 each start a test, and
            // the call at index 3 reads the third result and finishes, so the method runs four
            // times.
            if (_channelIndex == _bestChannelList.Count)
            {
                ErrorLogger.addToLog("WinTouch TputBugInvestigation: channelIndex == _bestChannelList.Count --> FinishChannelTputTest", "",LogLevel.info);
                FinishChannelTputTest();
                return;
            }

            CurrentFreq = _bestChannelList[_channelIndex].Frequency;

            var testCch = new List<double> { CurrentFreq };
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: bestChannelListCount = " + _bestChannelList.Count, "",LogLevel.info);
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: CurrentFreq = " + CurrentFreq, "",LogLevel.info);
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: _channelIndex = " + _channelIndex, "",LogLevel.info);
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: BestChannelsSamplesCount = " + _configHelper.BestChannelsSamplesCount, "",LogLevel.info);
            // Tests a single-frequency list and passes this method as the completion callback; the
            // sample count comes from the config helper.
            _siteSurveyor.PerformTputTest(testCch, DEFAULT_TEST_STEP, PerformBestChannelSearch, _configHelper.BestChannelsSamplesCount);
            // Incremented after the test is started, so the next run of this method sees the index
            // of the following channel.
            _channelIndex++;
        }
        
        private void FinishChannelTputTest()
        {
            ErrorLogger.addToLog("WinTouch TputBugInvestigation: FinishChannelTputTest Entered", "",LogLevel.info);
            IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated -= OnMoitorDataUpdated;
            // Unsubscribing first stops live gauge updates before the parent takes over.
            _parent.OnTputTestFinished(_maxTputCahnnel);
        }

        /// <summary>
        /// Stops live updates and zeroes the gauges; the channel list and best channel are left
        /// alone, and the next start resets them.
        /// </summary>
        internal void ClearData()
        {
            IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated -= OnMoitorDataUpdated;
            _channelIndex = 0;
            DownLinkTput = 0;
            UpLinkTput = 0;
            AggregatedTput = 0;
            CurrentAggTuputArrow = 0;

        }
        #endregion
    }
}
