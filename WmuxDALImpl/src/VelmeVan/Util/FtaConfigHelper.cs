using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALImpl.Classes.Fta.Helpers;

namespace VelmeVan.Util
{
    /// <summary>
    /// Helper class that containes all needed configurations for Fta execuation
    /// </summary> 
    class FtaConfigHelper : Model, IFtaConfigHelper, IClonable<IFtaConfigHelper>
    {

        #region Constanst

        /// <summary>
        /// Num of best channels that will be tested.
        /// </summary>
        private const int NUM_OF_BEST_CHANNELS = 3;

        /// <summary>
        /// Num of seconds in minute.
        /// </summary>
        private const int NUM_OF_SECONDS_IN_MINUTE = 60;

        /// <summary>
        /// Default spetcrum duration value.
        /// </summary>
        private const int DEFAULT_SPECTRUM_DURATION = 2;

        /// <summary>
        /// Default throughput value.
        /// </summary>
        private const double DEFAULT_TPUT_TARGET = 100;

        /// <summary>
        /// Default test time value.
        /// </summary>
        private const int DEFAULT_TEST_TIME = 2;

        /// <summary>
        /// Link establishment time.
        /// </summary>
        private const int LINK_ESTABLISH_TIME = 30;

        /// <summary>
        /// Default Qos stability samples count.
        /// </summary>
        private const int DEFAULT_SAMPLINT_COUNT = 10;

        #endregion

        #region Fields

        private IFtaSharedDataService _sharedData;
        private ILocalDevice _device;
        private string _tputTestTime;
        private string _totalTestTime;
        private bool _isSpectrumTestEnabled;
        private bool _isTputTestEnabled;
        private int _tputTestStep;
        private int _alignmentCbw;
        private double _currentFreq;
        private double _stopFrequency;
        private double _startFrequency;
        private double _freqResolution;
        private int _spectrumTestDuration;
        private bool _isInitialized;
        private bool _isConfigurationValid;
        private int _bestChannelsSamplesCount;
        private FtaConfigHelper _clonedConfigHelper;

        #endregion

        #region Ctor

        /// <summary>
        /// Creates new instance of FtaConfigHelper.
        /// </summary>
        public FtaConfigHelper()
        {          
            // The first entry is the default step chosen by ResetDefaults and MinStep, and the
            // last is MaxStep, so the list must stay ordered from smallest to largest.
            TputTestStepList = new List<int> { 5, DEFAULT_SAMPLINT_COUNT, 20, 40 };
            ChoosenFrequencysList = new ObservableCollection<double>();
            AllowedTputSteps = new ObservableCollection<double>();
            TputTestStepList.ForEach(a => AllowedTputSteps.Add(a));   
            // Runs before InitInternalData, so the setters' calls to UpdateTestDuration return
            // early and no channel list or duration is computed yet.
            ResetDefaults();                       
        }
        #endregion

        #region IFtaConfigHelper Members      

        /// <summary>
        /// Gets or sets indication if current configuration is valid configuration.
        /// </summary>
        public bool IsConfigurationValid
        {
            get { return _isConfigurationValid; }
            private set
            {
                _isConfigurationValid = value;
                NotifyOfPropertyChange(() => IsConfigurationValid);
            }
        }

        /// <summary>
        /// Gets or sets if spectrum test is enabled.
        /// </summary>
        public bool IsSpectrumTestEnabled
        {
            get { return _isSpectrumTestEnabled; }
            set
            {
                _isSpectrumTestEnabled = value;
                NotifyOfPropertyChange(() => IsSpectrumTestEnabled);
                // Every setter that feeds the duration recalculates it, so the total and the
                // validity flag stay in step with the inputs once the helper is initialized.
                UpdateTestDuration();
            }
        }

        /// <summary>
        /// Gets if it is a valid multipoint radios.
        /// </summary>
        public bool IsMultipointTest
        {
            get
            {
                // Resolved from the container on every read, so the answer follows whatever data
                // layer is current rather than the one present at construction.
                return IoC.Get<IDataAccess>().DataLayer is ICpeDataLayer;
            }
        }

        /// <summary>
        /// Gets or sets if throughput test is enabled.
        /// </summary>
        public bool IsTputTestEnabled
        {
            get { return _isTputTestEnabled; }
            set
            {
                _isTputTestEnabled = value;
                NotifyOfPropertyChange(() => IsTputTestEnabled);
                UpdateTestDuration();             
            }
        }

        /// <summary>
        /// Gets or sets tput test step time.
        /// </summary>
        public int TputTestStep
        {
            get { return _tputTestStep; }
            set
            {
                _tputTestStep = value;
                NotifyOfPropertyChange(() => TputTestStep);
                UpdateTestDuration();
            }
        }

        /// <summary>
        /// Gets possbile tput steps
        /// </summary>
        public double MinStep
        {
            // The setter is empty, so binding to MinStep or MaxStep can never change the step
            // bounds; they always come from TputTestStepList.
            get { return TputTestStepList[0]; }   
            set{}
        }

        public double MaxStep
        {
            get { return TputTestStepList[TputTestStepList.Count-1]; }
            set{}
        }

        /// <summary>
        /// Gets or sets spectrum test duration.
        /// </summary>
        public int SpectrumTestDuration
        {
            get { return _spectrumTestDuration; }
            set
            {
                _spectrumTestDuration = value;
                NotifyOfPropertyChange(() => SpectrumTestDuration);
                UpdateTestDuration();
            }
        }

        /// <summary>
        /// Gets or sets commission test duration.
        /// </summary>
        public int CommissionTestDuration
        {
            get;
            set;
        }

        /// <summary>
        /// Gets total test duration (throughput+spectrum).
        /// </summary>
        public int TotalTestDuration
        {
            get;
            private set;
        }       

        /// <summary>
        /// Gets or sets Cbw received from server.
        /// </summary>
        public int AlignmentCbw
        {
            get { return _alignmentCbw; }
            private set
            {
                _alignmentCbw = value;
                NotifyOfPropertyChange(() => AlignmentCbw);
            }
        }
      
        /// <summary>
        /// Gets or sets Uplink throughput target(changable on commission screen only).
        /// </summary>
        public double UpLinkTarget
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets Downlink throughput target(changable on commission screen only).
        /// </summary>
        public double DownlinkTarget
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets alignment frequency.
        /// </summary>
        public double AlignmentFrequency
        {
            get;
            set;
        }

        /// <summary>
        /// Gets current frequency configured in bl from device data.
        /// </summary>
        public double CurrentFreq
        {
            get { return _currentFreq; }
            private set
            {
                _currentFreq = value;
                NotifyOfPropertyChange(() => CurrentFreq);
            }
        }
        
        /// <summary>
        /// Gets or sets current stop frequency for test changed from configurations screen.
        /// </summary>
        public double StopFrequency
        {
            get { return _stopFrequency; }
            set
            {
                _stopFrequency = value;
                NotifyOfPropertyChange(() => StopFrequency);
                UpdateTestDuration();
            }
        }
        
        /// <summary>
        /// Gets or sets current start frequency for test changed from configurations screen.
        /// </summary>
        public double StartFrequency
        {
            get { return _startFrequency; }
            set
            {
                _startFrequency = value;
                NotifyOfPropertyChange(() => StartFrequency);
                UpdateTestDuration();
            }
        }

        /// <summary>
        /// Gets minimum available frequency.
        /// </summary>
        public double MinFrequency
        {
            // Throws if FrequencysList is still null (before InitInternalData) or empty, for
            // example when no channel of the current bandwidth is admin-enabled.
            get { return FrequencysList[0];}
        }

        /// <summary>
        /// Gets maximum available frequency.
        /// </summary>
        public double MaxFrequency
        {
            get { return FrequencysList[FrequencysList.Count-1];}
        }

        /// <summary>
        /// Gets max frequency range.
        /// </summary>
        public double MaxRange
        {
            get 
            {
                // The span covers Count-1 gaps between channels. For example, 5 channels at a
                // resolution of 5 give a span of 20, and a single channel falls back to one
                // resolution step.
                return FrequencysList.Count <= 1 ? _freqResolution : (FrequencysList.Count-1) * _freqResolution;
            }
        }

        /// <summary>
        /// Gets min frequency range.
        /// </summary>
        public double MinRange
        {
            get { return _freqResolution; }
        }

        /// <summary>
        /// Gets or sets frequency resolution.
        /// </summary>
        public double FreqResolution
        {
            get
            {
                return _freqResolution;
            }
            set
            {
                _freqResolution = value;
                NotifyOfPropertyChange(() => FreqResolution); 
            }
        }

        /// <summary>
        /// Gets sector id.
        /// </summary>
        public string SectorId
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets tput test step time list.
        /// </summary>
        public List<int> TputTestStepList
        {
            get; set;
        }

        /// <summary>
        /// Gets or sets allowed tput steps.
        /// </summary>
        public ObservableCollection<double> AllowedTputSteps
        {
            get; set;
        }

        /// <summary>
        /// Gets frequencys list.
        /// </summary>
        public List<double> FrequencysList
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets choosen frequencys.
        /// </summary>
        public ObservableCollection<double> ChoosenFrequencysList
        {
            get;
            private set;
        }      

        /// <summary>
        /// Gets total throughput test time.
        /// </summary>
        public string TputTestTime 
        {
            get { return _tputTestTime; }
            private set
            {
                _tputTestTime = value;
                NotifyOfPropertyChange(() => TputTestTime);
            } 
        }

        /// <summary>
        /// Gets total test time.
        /// </summary>
        public string TotalTestTime
        {
            get { return _totalTestTime; }
            private set
            {
                _totalTestTime = value;
                NotifyOfPropertyChange(() => TotalTestTime);
            }
        }

        /// <summary>
        /// Gets if radio supports high resolution.
        /// </summary>
        public bool IsHighResolution 
        {
            // Compares against the default throughput target of 100, so any radio whose channel
            // manager resolution is above 100 is treated as high resolution.
            get { return _device.ChannelManager.Resolution > DEFAULT_TPUT_TARGET; }
        }      

        /// <summary>
        /// Gets if alignment data is valid.
        /// </summary>
        public bool IsAlignmentDataValid
        {
            get
            {
                if (_sharedData.CurrentOrder == null)
                {
                    return false;
                }

                // A zero frequency or bandwidth counts as "not received", so any real value of
                // zero would also make the data invalid.
                if (string.IsNullOrEmpty(SectorId) || CurrentFreq == 0 || AlignmentCbw == 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Gets if commission data is valid
        /// </summary>
        public bool IsCommissionDataValid
        {
            get
            {
                // Zero on either target or on the duration counts as missing. InitInternalData
                // replaces zero order targets with 100, so these checks mostly guard against
                // values set elsewhere.
                if (UpLinkTarget == 0 || DownlinkTarget == 0)
                {
                    return false;
                }

                if (CommissionTestDuration == 0)
                {
                    return false;
                }
              

                return true;
            }
        }

        /// <summary>
        /// Gets best channels sample count.
        /// </summary>
        public int BestChannelsSamplesCount
        {
            get { return _bestChannelsSamplesCount; }
        }

        /// <summary>
        /// Initiates internal propreties
        /// </summary>
        public void InitInternalData()
        {
            // Cleared first so the setters below skip recalculation until every input is loaded.
            // The single UpdateTestDuration call at the end then does the work once.
            _isInitialized = false;
            _sharedData = IoC.Get<IFtaSharedDataService>();
            _device = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
            _bestChannelsSamplesCount =  FtaRegistryReaderHelper.StabilitySamplesCountViaRegistry();          

            DownlinkTarget = DEFAULT_TPUT_TARGET;
            UpLinkTarget = DEFAULT_TPUT_TARGET;
            
            // Must run before the commission order block, which looks up the order's frequency in
            // FrequencysList.
            SetStartAndStopFrequencies();
            var surveyOrder = _sharedData.CurrentOrder as ISiteSurveyWorkingOrder;
            if (surveyOrder != null)
            {
                // Zero in the order means "not specified", so the default is used. The targets are
                // rounded to one decimal place.
                SpectrumTestDuration = surveyOrder.SpectrumTestDuration == 0 ? DEFAULT_SPECTRUM_DURATION : surveyOrder.SpectrumTestDuration; 
                DownlinkTarget = surveyOrder.RequiredTputDL == 0 ?  DEFAULT_TPUT_TARGET : Math.Round(surveyOrder.RequiredTputDL, 1);
                UpLinkTarget = surveyOrder.RequiredTputUL == 0 ? DEFAULT_TPUT_TARGET : Math.Round(surveyOrder.RequiredTputUL, 1);
            }

            var commissionOrder = _sharedData.CurrentOrder as ICommissionWorkingOrder;
            if (commissionOrder != null)
            {
                SectorId = commissionOrder.SectorID;
                // Only a frequency present in the allowed list is accepted; anything else falls
                // back to the radio's current frequency.
                AlignmentFrequency = FrequencysList.Contains(commissionOrder.Frequency) ? commissionOrder.Frequency : CurrentFreq;              
            }

            _isInitialized = true;
            UpdateTestDuration();            
        }      

        /// <summary>
        /// Resets configurations to default.
        /// </summary>
        public void ResetDefaults()
        {
            // Takes the first step, 5. The setters run UpdateTestDuration, which does nothing
            // until InitInternalData has run.
            TputTestStep = TputTestStepList[0];
            CommissionTestDuration = DEFAULT_TEST_TIME;
            IsTputTestEnabled = true;
            IsSpectrumTestEnabled = true;
            SpectrumTestDuration = DEFAULT_SPECTRUM_DURATION;
        }

        /// <summary>
        /// Update total test duration
        /// </summary>
        public void UpdateTestDuration()
        {
            if(!_isInitialized)
            {
                return;
            }

            ChoosenFrequencysList.Clear();
            // Rebuilt on every change, so the list always matches the current start, stop and step
            // values.
            ChoosenFrequencysList.AddRange(SelectTestingChannels());

            // Same cap as NUM_OF_BEST_CHANNELS: at most 3 channels get the second, longer sampling
            // pass.
            var numOfBestChannelsToCheck = ChoosenFrequencysList.Count > NUM_OF_BEST_CHANNELS ? NUM_OF_BEST_CHANNELS : ChoosenFrequencysList.Count;
            double totalTime = 0;
            var waitTime = FtaRegistryReaderHelper.SiteSurveyOutOfSynchTimeViaRegistry();          

            // Each chosen channel costs wait + 30 s link setup + 10 samples; each best channel
            // costs wait + 30 + the stability sample count from the registry, plus 15 s more. For
            // example, with wait 0, 4 channels and 10 stability samples: 4*40 + 3*40 + 3*15 = 325
            // s.
            double tputTestTime = (ChoosenFrequencysList.Count * (waitTime + LINK_ESTABLISH_TIME +DEFAULT_SAMPLINT_COUNT))
                + (numOfBestChannelsToCheck * (waitTime + LINK_ESTABLISH_TIME + BestChannelsSamplesCount));       
                          
            tputTestTime += (numOfBestChannelsToCheck * 15);

            // The duration is in minutes. For example, 2 minutes gives 120 s.
            double spectrumTestTime = SpectrumTestDuration * NUM_OF_SECONDS_IN_MINUTE;
            spectrumTestTime = (int)Math.Round(spectrumTestTime);   

            if (IsTputTestEnabled)
            {
                totalTime += tputTestTime;
            }                       

            if (IsSpectrumTestEnabled)
            {
                totalTime += spectrumTestTime;
            }

            TotalTestDuration = (int)Math.Round(totalTime);
            // TimeSpan text is in h:mm:ss form, so 325 s shows as 00:05:25. The throughput time is
            // shown even when that test is disabled.
            TputTestTime = new TimeSpan(0, 0, (int)tputTestTime).ToString();
            TotalTestTime = new TimeSpan(0, 0, TotalTestDuration).ToString();
            
            ValidateConfigurations();
        }      

        /// <summary>
        /// Creates a revertable data,(enables to revert changes made at runtime to the last saved data).
        /// </summary>
        public void CreateRevertableData()
        {
            // The snapshot holds only the fields that RevertLastChanges restores. It must be taken
            // before RevertLastChanges is called, or that call dereferences null.
            _clonedConfigHelper = (FtaConfigHelper)Clone();
        }

        /// <summary>
        /// Revert to last saved data.
        /// </summary>
        public void RevertLastChanges()
        {
            // Goes through the public setters, so the duration is recalculated and change
            // notifications are raised for each restored value.
            IsSpectrumTestEnabled = _clonedConfigHelper.IsSpectrumTestEnabled;
            IsTputTestEnabled = _clonedConfigHelper.IsTputTestEnabled;
            SpectrumTestDuration = _clonedConfigHelper.SpectrumTestDuration;
            TputTestStep = _clonedConfigHelper.TputTestStep;
            StartFrequency = _clonedConfigHelper.StartFrequency;
            StopFrequency = _clonedConfigHelper.StopFrequency;
        }
        #endregion  
      
        /// <summary>
        /// Set start and end frequency values.
        /// </summary>
        private void SetStartAndStopFrequencies()
        {
            if (IsHighResolution)
            {             
                var channelMan = (IChannelManagerHR) _device.ChannelManager;           
                // High-resolution radios report the frequency scaled by 1000, so CurrentFreq is
                // divided down, and the list uses the same divided value.
                CurrentFreq = channelMan.Frequency / 1000;
                FrequencysList = new List<double> { CurrentFreq };
                // High-resolution and multipoint modes have a single channel, so start and stop
                // both equal that channel.
                StartFrequency = MinFrequency;               
                StopFrequency = MaxFrequency;
                _freqResolution = channelMan.Resolution;
            }
            else if(IsMultipointTest)
            {
                CurrentFreq = _device.ChannelManager.Frequency;
                FrequencysList = new List<double> { CurrentFreq };
                StartFrequency = MinFrequency;
                StopFrequency = MaxFrequency;
                _freqResolution = _device.ChannelManager.Resolution;
            }
            else
            {
                var currentCbw = _device.ChannelManager.ChannelBW;
                CurrentFreq = _device.ChannelManager.Frequency;
                // First throws if no bandwidth entry matches the current channel bandwidth. Only
                // admin-enabled channels are offered.
                FrequencysList = _device.ChannelManager.CbwList.First(a => a.CbwValue == currentCbw).ChannelsList.Where(items => items.IsAdminEnabled).Select(items => items.Value).ToList();
                StartFrequency = MinFrequency; 
                StopFrequency = MaxFrequency;
                _freqResolution = _device.ChannelManager.Resolution;
            }
        }     

        /// <summary>
        /// Validates current configuration.
        /// </summary>
        private void ValidateConfigurations()
        {
            if (!IsTputTestEnabled && !IsSpectrumTestEnabled)
            {
                IsConfigurationValid = false;
                return;
            }
          
            IsConfigurationValid = true;
        }

        /// <summary>
        /// Gets selected testing channels.
        /// </summary>
        /// <returns></returns>
        private IEnumerable<double> SelectTestingChannels()
        {
            var selectedChannels = new List<double>();
            // These modes always test just the start frequency, and the step is ignored.
            if (IsHighResolution || IsMultipointTest)
            {
                selectedChannels.Add(StartFrequency);
                return selectedChannels;        
            }

            // Channels run from start to stop in TputTestStep increments, and the stop value is
            // included when it lands on a step. For example, start 5000, stop 5020 and step 10
            // give 3 channels. A step of zero would never end the loop.
            for (var current = StartFrequency; current <= StopFrequency; current += TputTestStep)
            {               
                selectedChannels.Add(current);
            }          

            return selectedChannels;
        }
        
        /// <summary>
        /// Clone the helper.
        /// </summary>
        /// <returns>Cloned Config Helper.</returns>
        public IFtaConfigHelper Clone()
        {
             // Built through the constructor, so the clone gets defaults first; only these six
             // fields are then copied, with no device or frequency list.
             return new FtaConfigHelper
                 {
                    _isSpectrumTestEnabled = IsSpectrumTestEnabled,
                    _isTputTestEnabled = IsTputTestEnabled,
                    _spectrumTestDuration = SpectrumTestDuration,
                    _tputTestStep = TputTestStep,
                    _startFrequency = StartFrequency,
                    _stopFrequency = StopFrequency                    
                 };
        }
    }
}
