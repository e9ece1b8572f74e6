/*
 * Backs a CPE mobility configuration page. It holds the edited mobility type, mobility level,
 * allowable channel set, RSS threshold and shutdown timer, and compares each with a snapshot taken
 * when the page is loaded. Assigning InitialValues stores the page models, picks the channel
 * manager and RSS model, and then runs InitPageFields to fill the fields and take the snapshots.
 * IsPageDirty and IsErrorOnPage drive validation, and CreateWarningMessage calls the three
 * abstract hooks that subclasses supply. SetDirtyAttributes queues only the changed values, sends
 * them to the device, and re-snapshots on success.
 */
#region using...

using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using BraveRo;
using BraveRo.Extentions;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using LogoFX.Async;
using LogoFX.Core;
using LogoFX.Infra;
using LogoFX.Data;
using Caliburn.Micro;
using IShutDownConfigurationPageService = WmuxDALIntefaces.IConfigurationPagesService;

#endregion using...

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Most members read MobilityType[SelectedIndex], so MobilityType must be filled before
    /// InitialValues is assigned. IsLevelTableEnabled is the only member that guards against an
    /// empty list.
    /// </summary>
    internal abstract class MobilityCpeViewModelBase : MobilityViewModelBase
    {
        /// <summary>
        /// Snapshot of SelectedLevelIndex, taken in InitPageFields and again after a successful
        /// set; a difference marks the level as changed.
        /// </summary>
        protected int _initialLevelIndex;
        /// <summary>
        /// Snapshot of the selected mobility type, refreshed at the same points as the level
        /// snapshot.
        /// </summary>
        protected BLConsts.MobilityTypes _initialMobilityType;
        /// <summary>
        /// Page models keyed by configuration page; the Antenna entry is read through the indexer,
        /// so that key must be present when it is used.
        /// </summary>
        private Dictionary<BLConsts.eConfigPages, IModel> _initialValues;
        /// <summary>
        /// Assigned only for products that are not high resolution; ChannelsList is copied from its
        /// list only in that case, and after a successful set its list is replaced by the committed
        /// channels.
        /// </summary>
        private IChannelManagerCommon _channelManager;
        private IList<IChannel> _channelsList;
        /// <summary>
        /// Null when the page dictionary has no RSS entry; in that case the RSS threshold is
        /// neither compared nor written.
        /// </summary>
        protected IRss _initialRss;
        private int _rssThreshold;
        private int _shutDownTime;
        private int _initialShutDownTime;
        private int _minShutDownTime;
        private int _maxShutDownTime;
        /// <summary>
        /// Resolved once in the constructor; its IsResetAllowableChannelsDone flag suppresses
        /// writing the channel mask and makes every channel allowable instead.
        /// </summary>
        private IShutDownConfigurationPageService _configurationPagesService;
        private int _selectedIndex = 0;
        private int _selectedLevelIndex = 0;
        /// <summary>
        /// Called by CreateWarningMessage when the level changed but the type did not.
        /// </summary>
        protected abstract void CheckLevelChangedMessage();

        /// <summary>
        /// Called by CreateWarningMessage when the selected mobility type differs from its
        /// snapshot.
        /// </summary>
        protected abstract void CheckTypeChangedMessage();

        /// <summary>
        /// Called when the selected type is Nomadic and channel allowability differs from the
        /// committed list.
        /// </summary>
        protected abstract void CheckAllowableChangedMessage();

        /// <summary>
        /// Each read builds a new command, whose bool parameter is passed to Check and applied to
        /// every channel.
        /// </summary>
        public ICommand CheckCommand
        {
            get
            {
                return ActionCommand<bool>.Do(Check);
            }
        }

        /// <summary>
        /// Shutdown timer value in minutes. The setter does no clamping; MinShutDownTime and
        /// MaxShutDownTime only expose the bounds.
        /// </summary>
        public int ShutDownTime
        {
            get
            {
                return _shutDownTime;
            }
            set
            {
                _shutDownTime = value;
                NotifyOfPropertyChange(() => ShutDownTime);
            }
        }
        public int MinShutDownTime
        {
            get
            {
                return _minShutDownTime;
            }
            set
            {
                _minShutDownTime = value;
                NotifyOfPropertyChange(() => MinShutDownTime);
            }
        }
        public int MaxShutDownTime
        {
            get
            {
                return _maxShutDownTime;
            }
            set
            {
                _maxShutDownTime = value;
                NotifyOfPropertyChange(() => MaxShutDownTime);
            }
        }

        /// <summary>
        /// The LevelId of the entry at SelectedLevelIndex is the value written as the CPE mobility
        /// level.
        /// </summary>
        public List<MobilityItem> LevelsTable { get; set; }

        /// <summary>
        /// -1 means no level applies, which happens when the level table is disabled. Otherwise
        /// UpdateSelection derives it from the device's current level.
        /// </summary>
        public int SelectedLevelIndex
        {
            get
            {
                return _selectedLevelIndex;
            }
            set
            {
                _selectedLevelIndex = value;
                NotifyOfPropertyChange(() => SelectedLevelIndex);
            }
        }

        /// <summary>
        /// True only when the selected type passes IsMobileNomadicHsu; an empty MobilityType
        /// returns false rather than indexing out of range.
        /// </summary>
        public bool IsLevelTableEnabled
        {
            get
            {
                if (MobilityType.Count == 0)
                {
                    return false;
                }
                return MobilityType[_selectedIndex].IsMobileNomadicHsu();
            }
        }

        /// <summary>
        /// UpdateSelection runs before the notifications, so bindings see a level index that
        /// already matches the new type.
        /// </summary>
        public int SelectedIndex
        {
            get 
            { 
                return _selectedIndex; 
            }
            set
            {
                _selectedIndex = value;
                UpdateSelection();
                NotifyOfPropertyChange(() => SelectedIndex);
                NotifyOfPropertyChange(() => LevelsTable);
                NotifyOfPropertyChange(() => IsLevelTableEnabled);
            }
        }

        /// <summary>
        /// Returns true at the first differing field, in this order: level (ignored at -1), type
        /// (ignored at -1), channel allowability, RSS threshold (only with an RSS model) and
        /// shutdown time. When the channel section is shown, it also refreshes the alert as a side
        /// effect, but too few channels alone does not make the page dirty.
        /// </summary>
        internal override bool IsPageDirty
        {
            get
            {
                if (AllowableChannelsVisiblity)
                {
                    if (ChannelsList.Count(channel => channel.IsAllowable) < MIN_NUM_OF_ACS_ALLOWED_CHANNELS)
                    {
                        ValidationAlert = GlobalResource.MinOneChannelNumberSelectionMsg;
                        IsAlertVisible = true;
                    }
                    else
                    {
                        IsAlertVisible = false;
                    }
                }

                if (_initialLevelIndex != SelectedLevelIndex && SelectedLevelIndex != -1)
                {
                    return true;
                }
                if ((SelectedIndex != -1) && (_initialMobilityType != MobilityType[SelectedIndex]))
                {
                    return true;
                }
                if (IsAllowableChannelsDirty())
                {
                    return true;
                }
                if ((_initialRss != null) && (RssThreshold != _initialRss.RssMobilityThresholdCpe))
                {
                    return true;
                }
                if (_initialShutDownTime != ShutDownTime)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Reports an error in two cases: switching to Mobile while the Antenna page model says
        /// External, or showing the channel section with fewer than one allowable channel. For
        /// example, all channels unchecked gives a count of 0, which is below 1, so the alert is
        /// raised and true is returned.
        /// </summary>
        internal override bool IsErrorOnPage
        {
            get
            {
                if (_initialMobilityType != MobilityType[SelectedIndex] && MobilityType[SelectedIndex] == BLConsts.MobilityTypes.Mobile)
                {
                    var antenna = _initialValues[BLConsts.eConfigPages.Antenna] as IAntenna;
                    if ((antenna != null) && (antenna.AntennaType == WmuxCommonCS.GlobalConsts.eAntennaType.External))
                    {
                        return true;
                    }
                }

                if (AllowableChannelsVisiblity)
                {
                    if (ChannelsList.Count(channel => channel.IsAllowable) < MIN_NUM_OF_ACS_ALLOWED_CHANNELS)
                    {
                        ValidationAlert = GlobalResource.MinOneChannelNumberSelectionMsg;
                        IsAlertVisible = true;
                        return true;
                    }
                }
                // Reached only when the channel rule holds, so any earlier channel alert is
                // cleared here; the antenna return above leaves the alert untouched.
                IsAlertVisible = false;

                return false;
            }
        }

        /// <summary>
        /// The channel manager and the RSS model must be set before InitPageFields runs, because it
        /// reads both. The page name is chosen from the device's current CPE mobility type.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                _initialValues = value;
                if (!m_device.Product.IsHighResolution)
                {
                    // The ACS entry is read through the indexer and cast, so for these products it
                    // must exist and implement IChannelManagerCommon.
                    _channelManager = (IChannelManagerCommon)value[BLConsts.eConfigPages.ACS];
                }
                Name = (((IMobilityDevice)m_device).MobilityTypeInCpe == BLConsts.MobilityTypes.Nomadic) ? GlobalResource.MobilityPageName : GlobalResource.NomadicPageName;
                if (value.ContainsKey(BLConsts.eConfigPages.RSS))
                {
                    _initialRss = (IRss)value[BLConsts.eConfigPages.RSS];
                }  

                InitPageFields();
            }
        }

        private bool _showAntennaErrorMessage;

        public bool ShowAntennaErrorMessage
        {
            get
            {
                return _showAntennaErrorMessage;
            }
            set
            {
                _showAntennaErrorMessage = value;
                NotifyOfPropertyChange(() => ShowAntennaErrorMessage);
            }
        }

        private bool _showRegisteredErrorMessage = false;

        public bool ShowRegisteredErrorMessage
        {
            get
            {
                return _showRegisteredErrorMessage;
            }
            set
            {
                _showRegisteredErrorMessage = value;
                NotifyOfPropertyChange(() => ShowRegisteredErrorMessage);
            }
        }

        /// <summary>
        /// Holds Clone results of the channel manager's list, so edits stay apart from the
        /// committed list. It is null for high-resolution products, which hides the channel section
        /// and makes channel dirtiness false.
        /// </summary>
        public IList<IChannel> ChannelsList
        {
            get
            {
                return _channelsList;
            }
            set
            {
                _channelsList = value;
                NotifyOfPropertyChange(() => ChannelsList);
            }
        }

        /// <summary>
        /// Mask characters: the mask holds one character per channel index, '0' for not allowable
        /// and '1' for allowable.
        /// </summary>
        private const char NOT_ALLOWABLE_CHANNEL_CHAR = '0';
        private const char ALLOWABLE_CHANNEL_CHAR = '1';
        /// <summary>
        /// At least this many channels must stay allowable; both validation and the mask write
        /// enforce it.
        /// </summary>
        private const int MIN_NUM_OF_ACS_ALLOWED_CHANNELS = 1;
        /// <summary>
        /// RSS threshold bounds in dBm, exposed through the range properties and the tooltip.
        /// </summary>
        private const int MIN_RSS_THRESHOLD = -80;
        private const int MAX_RSS_THRESHOLD = -40;
        /// <summary>
        /// Bounds in minutes exposed through MinShutDownTime and MaxShutDownTime.
        /// </summary>
        private const int MIN_SHUTDOWN_TIME_IN_MINUTES = 1;
        private const int MAX_SHUTDOWN_TIME_IN_MINUTES = 1000;

        public string ValidationAlert
        {
            get { return _validationAlert; }
            private set
            {
                _validationAlert = value;
                 
                NotifyOfPropertyChange(() => ValidationAlert);
            }
        }

        private string _validationAlert;

        public bool IsAlertVisible
        {
            get { return _isAlertVisible; }
            set
            {
                _isAlertVisible = value;
                NotifyOfPropertyChange(() => IsAlertVisible);
            }
        }

        private bool _isAlertVisible = false;

        /// <summary>
        /// True only for Nomadic when a channel list exists; InitPageFields raises the change
        /// notification for it.
        /// </summary>
        public bool AllowableChannelsVisiblity
        {
            get
            {
                return MobilityType[SelectedIndex] == BLConsts.MobilityTypes.Nomadic && ChannelsList != null;
            }
        }

        public int RssThreshold
        {
            get
            {
                return _rssThreshold;
            }
            set
            {
                _rssThreshold = value;
                NotifyOfPropertyChange(() => RssThreshold);
            }
        }

        public double MinRssThresholdRange { get; private set; }

        public double MaxRssThresholdRange { get; private set; }

        public string RssThresholdToolTip { get; private set; }

        /// <summary>
        /// The tooltip reads "Range: -80 to -40 [dBm]". The shutdown section stays hidden until
        /// InitPageFields finds a positive timer, and the service is resolved through IoC, so the
        /// container must already be configured.
        /// </summary>
        protected MobilityCpeViewModelBase(IDevice device): base(device)
        {
            RssThresholdToolTip = string.Format("Range: {0} to {1} [dBm]", MIN_RSS_THRESHOLD, MAX_RSS_THRESHOLD);
            IsShutDownConfigurationVisible = false;
            _configurationPagesService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IShutDownConfigurationPageService>();
        }

        /// <summary>
        /// A type change takes precedence: because of the else-if, no level message appears when
        /// the type also changed. A type change also flags a reset and a delayed resync with a wait
        /// of 3000. The channel message is checked independently of both.
        /// </summary>
        internal override void CreateWarningMessage()
        {
            if (_initialMobilityType != MobilityType[SelectedIndex])
            {
                CheckTypeChangedMessage();
                IsResetRequired = true;
                IsDelayed = true;
                DelayedResyncWaitingTime = 3000;
            }
            else if (MobilityType[SelectedIndex].IsMobileNomadicHsu() && _initialLevelIndex != SelectedLevelIndex)
            {
                CheckLevelChangedMessage();
            }
            if (MobilityType[SelectedIndex] == BLConsts.MobilityTypes.Nomadic && IsAllowableChannelsDirty())
            {

                CheckAllowableChangedMessage();
            }
        }

        /// <summary>
        /// The snapshots are refreshed only when the response is non-null and carries no error, and
        /// the callback runs in every case. With nothing queued, the callback receives an empty
        /// response at once and no request is sent.
        /// </summary>
        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            AddDirtyValuestToSetList();

            if (m_device.HasDataToSet)
            {
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.ConfigureDevice, e =>
                {
                    if (e != null && e.Error == null)
                    {
                        UpdateInitialValues();
                    }
                    callback(e);
                });
            }
            else
            {
                callback(new AsyncResponceEventArgs<IUIResponse>());
            }
        }

        /// <summary>
        /// Each block queues an attribute only when its value differs from its snapshot, so
        /// unchanged fields are never written.
        /// </summary>
        protected override void AddDirtyValuestToSetList()
        {
            if (_initialMobilityType != MobilityType[SelectedIndex])
            {
				// On ULC products, Fixed is written as the Fixed_ULC value.
				if(m_device.IsUlcProduct && MobilityType[SelectedIndex] == BLConsts.MobilityTypes.Fixed)
				{
					m_device.SetAttributeData(MibAttributes.MobilTypeInCpe, (int)BLConsts.MobilityTypes.Fixed_ULC, 0);
				}
				else
				{
					m_device.SetAttributeData(MibAttributes.MobilTypeInCpe, (int)MobilityType[SelectedIndex], 0);
				}
                // Switching to Fixed turns the buzzer on and writes this one-character string to
                // SectorId. Mobile turns the buzzer off, and other types queue nothing more.
                var mobilBssId = "\0";
                switch (MobilityType[SelectedIndex])
                {
                    case (BLConsts.MobilityTypes.Fixed):
                        {
                            SetBuzzerMode(GlobalConsts.BuzzerMode.On);
                            m_device.SetAttributeData(MibAttributes.SectorId, mobilBssId, 0);
                            break;
                        }
                    case (BLConsts.MobilityTypes.Mobile):
                        {
                            SetBuzzerMode(GlobalConsts.BuzzerMode.Off);
                            break;
                        }
                }
            }
            // Requires the level table to be enabled and a valid index; a selection of the Stop
            // level is never written.
            if (_initialLevelIndex != SelectedLevelIndex && SelectedLevelIndex != -1 && IsLevelTableEnabled)
            {
                if (LevelsTable[SelectedLevelIndex].LevelId != BLConsts.MobilityLevels.Stop)
                {
                    m_device.SetAttributeData(MibAttributes.MobilLevelInCpe, (int)LevelsTable[SelectedLevelIndex].LevelId, 0);

                }
            }
            // This checks the device's current type, not the selected one. A mask with no '1' is
            // not written, which keeps at least one allowable channel.
            if (((IMobilityDevice)m_device).MobilityTypeInCpe == BLConsts.MobilityTypes.Nomadic &&
                IsAllowableChannelsDirty() && !_configurationPagesService.IsResetAllowableChannelsDone)
            {
                var newBitMask = BuildAllowableChannelsString();
                if (!string.IsNullOrEmpty(newBitMask) && newBitMask.Contains(ALLOWABLE_CHANNEL_CHAR))
                {
                    m_device.SetAttributeData(MibAttributes.ChannelAllowabilityStr, newBitMask, 0);
                } 
            }

            // After a reset, every channel in the manager is marked allowable and recopied, so the
            // page shows the reset state.
            if (_configurationPagesService.IsResetAllowableChannelsDone)
            {
                _channelManager.ChannelsList.ForEach(channel => channel.IsAllowable = true);
                ChannelsList = _channelManager.ChannelsList.Select(a => a.Clone()).ToList();
            }

            if ((_initialRss != null) && (RssThreshold != _initialRss.RssMobilityThresholdCpe))
            {
                m_device.SetAttributeData(MibAttributes.MobilityRssThresholdInCpe, RssThreshold, 0); 
            }
            if (_initialShutDownTime != ShutDownTime)
            {
                m_device.SetAttributeData(MibAttributes.ShutdownTimerUserConfig, ShutDownTime,
                    0);
            }
        }

        /// <summary>
        /// When the device reports software capabilities and the AlarmInCpe feature exists, the
        /// buzzer is written only if that feature is supported. Otherwise it is written for every
        /// non-ULC product, so a ULC product without capability data gets no buzzer write.
        /// </summary>
        private void SetBuzzerMode(GlobalConsts.BuzzerMode mode)
        {
            if (m_device.Support.SwCapabilitySupported
                && m_device.Support.FeatureExist(SwFeature.AlarmInCpe)) 
            {
                if (m_device.Support.FeatureSupported(SwFeature.AlarmInCpe))
                {
                    m_device.SetAttributeData(MibAttributes.Buzzer, (int) mode, 0);
                }
            }
            else if (m_device.IsUlcProduct == false ) 
            {
                m_device.SetAttributeData(MibAttributes.Buzzer, (int) mode, 0);
            }
        }

        /// <summary>
        /// Makes the current edits the new baseline. The channel manager's list becomes fresh
        /// clones of ChannelsList, and the RSS model's threshold is overwritten so that it serves
        /// as the RSS snapshot.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            _initialMobilityType = MobilityType[SelectedIndex];
            _initialLevelIndex = SelectedLevelIndex;
            _initialShutDownTime = ShutDownTime;

            if (ChannelsList != null)
            {
                _channelManager.ChannelsList = ChannelsList.Select(a => a.Clone()).ToList();
            }
            if (_initialRss != null)
            {
                _initialRss.RssMobilityThresholdCpe = RssThreshold;
            }
        }

        internal override void RefreshFieldsValues()
        {
            CreateFixedCpeOptions();
        }

        /// <summary>
        /// Acts only when the combo holds exactly Fixed. Mobile is added only when the antenna is
        /// not External and the link is not registered or registered-passive; the two flags show
        /// which condition blocked it. After Mobile is added the count is 2, so a second call
        /// returns early and adds no duplicate.
        /// </summary>
        protected void CreateFixedCpeOptions()
        {
            if (!(MobilityType.Count ==1 && MobilityType[0] == BLConsts.MobilityTypes.Fixed))
            {
                return;
            }

            ShowAntennaErrorMessage = false;
            ShowRegisteredErrorMessage = false;
            var antenna = _initialValues[BLConsts.eConfigPages.Antenna] as IAntenna;
            ShowAntennaErrorMessage = ((antenna != null) && (antenna.AntennaType == WmuxCommonCS.GlobalConsts.eAntennaType.External));
            ShowRegisteredErrorMessage = LinkStateIsRegisteredOrRegPassive;

            if (!ShowAntennaErrorMessage && !ShowRegisteredErrorMessage)
            {
                MobilityType.Add(BLConsts.MobilityTypes.Mobile);
            }
        }

        /// <summary>
        /// The device level is one-based. For example, a level whose integer value is 3 selects
        /// index 2, and a disabled level table yields -1.
        /// </summary>
        protected void UpdateSelection()
        {
            SelectedLevelIndex = IsLevelTableEnabled
                ? (int)((IMobilityDevice)m_device).MobilityLevelInCpe - 1
                : -1;
            
        }

        #region Private Methods

        /// <summary>
        /// Compares the committed list and the edited list element by element on IsAllowable only.
        /// A null ChannelsList counts as not dirty.
        /// </summary>
        private bool IsAllowableChannelsDirty()
        {
            if (ChannelsList != null)
            {
                return
                    !_channelManager.ChannelsList.SequenceEqual(
                        ChannelsList,
                        (channel1, channel2) => (channel1.IsAllowable == channel2.IsAllowable));
            }
            return false;
        }

        /// <summary>
        /// The mask length is 1 + (max - min) / resolution. For example, min 5000, max 5010 and
        /// resolution 5 give 1 + 10/5 = 3 characters, "000"; an allowable channel with Index 2
        /// turns it into "001". Every channel Index must fall inside that length.
        /// </summary>
        private string BuildAllowableChannelsString()
        {
            var numberOfChannels =
                (int)
                (1 +
                 (_channelManager.MaxFrequency - _channelManager.MinFrequency)/
                 _channelManager.Resolution);
            string bitMask = new string(NOT_ALLOWABLE_CHANNEL_CHAR, numberOfChannels);
            char[] allowableChars = bitMask.ToCharArray();
            ChannelsList.ForEach(channel =>
            {
                if (channel.IsAllowable)
                {
                    allowableChars[channel.Index] = ALLOWABLE_CHANNEL_CHAR;
                }
            });
            bitMask = new string(allowableChars);
            return bitMask;
        }

        #endregion Private Methods

        /// <summary>
        /// Raises the IsErrorOnPage notification so bindings re-evaluate validation after a bulk
        /// check or uncheck.
        /// </summary>
        private void Check(bool isCheck)
        {
            ChannelsList.ForEach(a => a.IsAllowable = isCheck);
            IsAlertVisible = false;
            NotifyOfPropertyChange(() => IsErrorOnPage);
        }

        /// <summary>
        /// Setting SelectedIndex to 0 already runs UpdateSelection, and the snapshots are taken
        /// only after the selection is settled. A timer configuration of zero or less hides the
        /// shutdown section.
        /// </summary>
        protected override void InitPageFields()
        {
            SelectedIndex = 0;
            UpdateSelection();
            _initialMobilityType = MobilityType[SelectedIndex];
            _initialLevelIndex = SelectedLevelIndex;

            if (!m_device.Product.IsHighResolution)
            {
                if (_channelManager.ChannelsList != null)
                {
                    ChannelsList = _channelManager.ChannelsList.Select(a => a.Clone()).ToList();
                }
            }
            
            MaxRssThresholdRange = MAX_RSS_THRESHOLD;
            MinRssThresholdRange = MIN_RSS_THRESHOLD;
            if (_initialRss != null)
            {
                RssThreshold = _initialRss.RssMobilityThresholdCpe;
            }
            
            MinShutDownTime = MIN_SHUTDOWN_TIME_IN_MINUTES;
            MaxShutDownTime = MAX_SHUTDOWN_TIME_IN_MINUTES;
            _initialShutDownTime = m_device.GlobalData.ShutdownTimerUserConfig;
            IsShutDownConfigurationVisible = _initialShutDownTime > 0;
            ShutDownTime = _initialShutDownTime;

            NotifyOfPropertyChange(() => AllowableChannelsVisiblity);
        }

        private bool _isShutDownConfigurationVisible;

        /// <summary>
        /// Fills the combo only while it is empty. The three checks are independent, so one device
        /// type can add more than one entry; the last check appends Fixed for a Mobile device.
        /// </summary>
        protected void InitMobilityTypeCombo()
        {
            if (MobilityType.Count == 0)
            {
                if (((IMobilityDevice)m_device).MobilityTypeInCpe.IsMobileNomadicHsu())
                {
                    MobilityType.Add(((IMobilityDevice)m_device).MobilityTypeInCpe);
                }
                if (((IMobilityDevice)m_device).MobilityTypeInCpe.IsFixedHsu())
                {
                    MobilityType.Add(BLConsts.MobilityTypes.Fixed);
                }
                if (((IMobilityDevice)m_device).MobilityTypeInCpe == BLConsts.MobilityTypes.Mobile)
                {
                    MobilityType.Add(BLConsts.MobilityTypes.Fixed);
                }
            }
        }
        public bool IsShutDownConfigurationVisible
        {
            get
            {
                return _isShutDownConfigurationVisible;
            }
            set
            {
                _isShutDownConfigurationVisible = value;
                NotifyOfPropertyChange(() => IsShutDownConfigurationVisible);
            }
        }
    }
}
