/*
 * Backs a channel settings page for a device. Setting InitialValues or InitialValuesList stores
 * the channel manager model and calls InitPageFields, which fills the bindable state: bandwidth,
 * operation channel, a free "Other" channel value, a per-channel allowability list and the
 * scanning threshold. Most members dereference m_initialValues, m_cbwList or m_operationChannel,
 * so they need that initialization first. Changing the bandwidth reloads the channel list from the
 * matching bandwidth entry, and picking a specific channel while ACS is off marks only channels
 * equal to it as allowable. IsPageDirty, IsErrorOnPage and CreateWarningMessage judge the pending
 * changes; AddDirtyValuestToSetList then writes the changed attributes to the device, and
 * UpdateInitialValues copies the current state back into the model so the page reads clean again.
 * For base stations, a subscription to the channel manager's PropertyChanged follows device-side
 * frequency changes and is removed in Dispose.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Caliburn.Micro.Extensions;
using System.Linq;
using System.Windows.Input;
using LogoFX.Core;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Caliburn.Micro;
using Extensions = WmuxCommonCS.ExtensionMethods;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Derives from ChannelBase and reads and writes its fields (m_channelBandwidth, m_cbwList,
    /// m_globalData, m_device, m_isPageDirty) directly.
    /// </summary>
    internal class ChannelViewModel : ChannelBase
    {
        #region Private members
        /// <summary>
        /// Channel manager model received through InitialValues or InitialValuesList. It is the
        /// baseline for dirty checks. UpdateInitialValues rewrites it, and so does the bandwidth
        /// setter, which replaces its ChannelsList.
        /// </summary>
        private IChannelManagerCommon m_initialValues;
        private string m_operationChannel;
        /// <summary>
        /// Drop-down display strings: each default channel value divided by 1000 with three
        /// decimals, followed by the "Other" entry.
        /// </summary>
        private List<string> m_defaultChannelList;
        /// <summary>
        /// The same default channels as unformatted double strings, without "Other". Used to decide
        /// whether the operation channel is shown by value or as "Other".
        /// </summary>
        private List<string> m_defaultChannelListInternal;
        /// <summary>
        /// Working channel list bound to the matrix. It is assigned from clones, so ticking
        /// channels doesn't alter m_initialValues.ChannelsList until UpdateInitialValues.
        /// </summary>
        private IList<IChannel> m_channelsList;
        /// <summary>
        /// Lower bound of the "Other" editor, taken from the first value of the current channel
        /// list.
        /// </summary>
        private double m_otherMinChannel;
        /// <summary>
        /// Upper bound of the "Other" editor, taken from the last value of the current channel
        /// list.
        /// </summary>
        private double m_otherMaxChannel;
        private double m_otherCurrentChannel;
        /// <summary>
        /// While true, a new OtherChannelCurrentView value also becomes the operation channel.
        /// </summary>
        private bool m_isOtherVisible;
        /// <summary>
        /// Template of '0' characters, one per position between MinFrequency and MaxFrequency at
        /// Resolution steps, built in InitPageFields. Both build methods copy it and put '1' at the
        /// allowed positions.
        /// </summary>
        private string m_AllowableChannelsStr;
        private bool m_bIsDFSOn;
        private bool m_bIsACSEnabled;
        /// <summary>
        /// Fixed in the constructor from whether the device is an IBts.
        /// </summary>
        private bool m_bIsBTS;
        /// <summary>
        /// Set in the constructor; true only for base stations whose Support reports HssSupported.
        /// </summary>
        private bool m_bIsACSSupported;
        private bool m_isAlertVisible;
        /// <summary>
        /// True until the first UpdateInitialValues. Together with !IsConfig, it makes
        /// InitPageFields start the model with ACS off.
        /// </summary>
        private bool m_wizardFirstTimeOpened;
        /// <summary>
        /// Channel values offered to the "Other" editor, refilled on every bandwidth change.
        /// </summary>
        private ObservableCollection<double> _allowedChannelsValues;
        private IConfigurationPagesService _configurationPagesService;
        private string _validationAlert;
        private int _thresholdForScanning;
        /// <summary>
        /// Marks a position that is not allowed in the allowability strings.
        /// </summary>
        private const char NOT_ALLOWABLE_CHANNEL_CHAR = '0';
        /// <summary>
        /// Marks an allowed position in the allowability strings; a string is written to the device
        /// only if it contains at least one.
        /// </summary>
        private const char ALLOWABLE_CHANNEL_CHAR = '1';
        /// <summary>
        /// With ACS on, fewer allowable channels than this is a page error. UpdateInitialValues
        /// also enables ACS at this count or above.
        /// </summary>
        private const int MIN_NUM_OF_ACS_ALLOWED_CHANNELS = 2;
        private const int NUM_OF_CHANNELS_WHEN_ACS_DISABLED = 1;
        /// <summary>
        /// Drop-down entry for a free value, and the text OperationChannelView returns when the
        /// channel is not a default one.
        /// </summary>
        private const string CHANNEL_SELECTION_OTHER = "Other";
        /// <summary>
        /// Value written to ReAlignmentOnStartup on CPEs when ACS is on.
        /// </summary>
        private const int DISABLE_REALIGNMENT_ON_STARTUP = 1;
        #endregion // Private members

        public string ThresholdForScanningToolTip
        {
            get { return GlobalResource.ThresholdForScanning; }
        }

        /// <summary>
        /// Checks each change source in turn and returns true at the first dirty one. The ACS and
        /// bandwidth checks in the middle never make the page dirty; they only refresh
        /// ValidationAlert and IsAlertVisible, so reading this property can show or hide the alert.
        /// </summary>
        internal override bool IsPageDirty
        {
            get
            {
                // Resets the base flag so a clean result doesn't carry over from an earlier read.
                m_isPageDirty = false;

                // The channel is compared as text: a stored Frequency of 5745 matches
                // m_operationChannel "5745".
                if (m_channelBandwidth != m_initialValues.ChannelBW || !m_operationChannel.Equals(m_initialValues.Frequency.ToString()))
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (VisibilitySectorIdView && SectorIdControl.IsDirty)
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (IsDelaySensitivityFeatureVisible && m_globalData != null && m_globalData.DelaySensitivity != m_currentDelaySensitivity)
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (IsUcbpSupported && UCBPControl.IsDirty)
                {
                    m_isPageDirty = true;
                    return true;
                }

                // Allowability edits count as a change only on base stations.
                if (IsAllowableChannelsDirty() && m_bIsBTS)
                {
                    m_isPageDirty = true;
                    return true;
                }

                // Example: with ACS on and one ticked channel, 1 < 2 and the minimum-selection
                // alert appears; two ticked channels clear it.
                if (m_bIsACSEnabled)
                {
                    if (GetNumOfAllowableChannels() < MIN_NUM_OF_ACS_ALLOWED_CHANNELS)
                    {
                        ValidationAlert = GlobalResource.MinTwoChannelNumberSelectionMsg;
                        IsAlertVisible = true;
                    }
                    else
                    {
                        IsAlertVisible = false;
                    }
                }

                // This runs only when no ACS alert is showing. A changed bandwidth whose list has
                // no allowable channel shows the compatibility alert; any other case hides it.
                if (!IsAlertVisible)
                {
                    if (m_channelBandwidth != m_initialValues.ChannelBW && GetNumOfAllowableChannels() <= 0)
                    {
                        ValidationAlert = GlobalResource.CbwAndChannelsCompatibility;
                        IsAlertVisible = true;
                    }
                    else
                    {
                        IsAlertVisible = false;
                    }
                }

                if (WiMaxConfigViewModel != null && IsWiMaxSupported && WiMaxConfigViewModel.IsDirty)
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (IsAtpcSupported)
                {
                    // The rate is compared only outside Auto mode, so in Auto a differing rate
                    // alone leaves the page clean.
                    if (AtpcMode != _atpcConfig.Mode || (AtpcMode != WmuxDALIntefaces.AtpcModes.Auto && AtpcRate != _atpcConfig.Rate))
                    {
                        m_isPageDirty = true;
                        return true;
                    }
                }

                if (IsResourceAllocationRequired && BeRatio.IsDirty)
                {
                    m_isPageDirty = true;
                    return true;
                }

                // Compares the model's backwards-compatibility state with the page's current
                // toggle.
                if (m_globalData != null && m_globalData.Gen4BackwardsCompatibilityState != IsBackwardsCompatibilityModeEnabled)
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (IsLinkQualityDetectionSupported && LinkQualityDetection.IsDirty)
                {
                    m_isPageDirty = true;
                    return true;
                }

                // Compares the edited threshold with the model value committed by
                // UpdateInitialValues.
                if (IsThresholdForScanningSupported && m_initialValues.ThresholdForScanning != ThresholdForScanning)
                {
                    m_isPageDirty = true;
                    return true;
                }

                if (IsSecuredSyncVisible && m_globalData != null && m_globalData.SecuritySyncType != m_currentSecuritySyncType)
                {
                    m_isPageDirty = true;
                    return true;
                }

                // Reached only when no check returned, so this returns the false set at the top.
                return m_isPageDirty;
            }
        }

        /// <summary>
        /// Lower bound the view receives for the threshold editor; the ThresholdForScanning setter
        /// does not enforce it.
        /// </summary>
        public int MinThresholdForScanning
        {
            get { return -120; }
        }
        /// <summary>
        /// Upper bound the view receives for the threshold editor; the setter does not enforce it
        /// either.
        /// </summary>
        public int MaxThresholdForScanning
        {
            get { return -20; }
        }

        /// <summary>
        /// Seeded from the model in InitPageFields only when the feature is supported. It is
        /// compared with m_initialValues.ThresholdForScanning for dirtiness and for writing.
        /// </summary>
        public int ThresholdForScanning
        {
            get { return _thresholdForScanning; }
            set
            {
                _thresholdForScanning = value;
                NotifyOfPropertyChange(() => ThresholdForScanning);
            }
        }

        #region Public Properties
        /// <summary>
        /// Returns true at the first failing check. Like IsPageDirty, it also sets ValidationAlert
        /// and IsAlertVisible, so each read can change the alert shown.
        /// </summary>
        internal override bool IsErrorOnPage
        {
            get
            {
                if (VisibilitySectorIdView)
                {
                    // A sector ID left empty as it was is not validated; every later check,
                    // including the channel alerts, still runs.
                    if (!SectorIdControl.FullSectorId.EqualsToAll(new string[] { m_initialSectorId, String.Empty }) && SectorIdControl.HaveError)
                    {
                        return true;
                    }
                }

                // The ACS check runs only while the channel view is shown, which the constructor
                // enables for base stations. It returns early, so the bandwidth check below can't
                // replace its message.
                if (VisibilityChannelView && m_bIsACSEnabled)
                {
                    if (GetNumOfAllowableChannels() < MIN_NUM_OF_ACS_ALLOWED_CHANNELS)
                    {
                        ValidationAlert = GlobalResource.MinTwoChannelNumberSelectionMsg;
                        IsAlertVisible = true;
                        return true;
                    }
                    else
                    {
                        IsAlertVisible = false;
                    }
                }

                // A changed bandwidth with zero allowable channels is an error. Reaching the else
                // hides the alert, so a page with no channel error ends with the alert hidden.
                if (VisibilityChannelView && m_channelBandwidth != m_initialValues.ChannelBW && GetNumOfAllowableChannels() <= 0)
                {
                    ValidationAlert = GlobalResource.CbwAndChannelsCompatibility;
                    IsAlertVisible = true;
                    return true;
                }
                else
                {
                    IsAlertVisible = false;
                }

                // The WiMax, resource allocation and link quality sub-controls add their own
                // errors only when their feature is present.
                if (WiMaxConfigViewModel != null && IsWiMaxSupported && WiMaxConfigViewModel.IsErrorOnPage)
                {
                    return true;
                }

                if (IsResourceAllocationRequired && BeRatio.HasError)
                {
                    return true;
                }

                if (IsLinkQualityDetectionSupported && LinkQualityDetection.HasError)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Height for the channel row: 30 when the channel view is shown, 0 to collapse it.
        /// </summary>
        public int MinchannelRowHight
        {
            get { return VisibilityChannelView ? 30 : 0; }
        }


        /// <summary>
        /// The ChannelPage entry must be present and be an IChannelManagerCommon; otherwise the
        /// indexer or the cast throws. WiMax and ATPC entries are optional. InitPageFields runs
        /// last, so it sees everything stored here.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                m_initialValues = (IChannelManagerCommon)value[BLConsts.eConfigPages.ChannelPage];
                if (IsDelaySensitivityFeatureVisible)
                {
                    // Global data is read only when the delay-sensitivity feature is visible. The
                    // later checks that use m_globalData test it for null.
                    m_globalData = value[BLConsts.eConfigPages.GlobalDataPage] as IGlobalDataBts;
                }

                // The WiMax sub view model is initialized only when the dictionary carries a WiMax
                // entry.
                if (value.ContainsKey(BLConsts.eConfigPages.WiMaxPage))
                {
                    WiMaxConfigViewModel.ShareDataHelper = (BtsPageDataHelper)SharedDataHelper;
                    WiMaxConfigViewModel.Init((IWiMax)value[BLConsts.eConfigPages.WiMaxPage]);
                }

                if (value.ContainsKey(BLConsts.eConfigPages.AtpcPage))
                {
                    _atpcConfig = (IAtpc)value[BLConsts.eConfigPages.AtpcPage];
                }

                InitPageFields();
            }
        }

        /// <summary>
        /// List variant: element 0 of the ChannelPage list is the channel model, and a second
        /// element, if present, is used as the WiMax model. ATPC data is not read here.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, List<IModel>> InitialValuesList
        {
            set
            {
                m_initialValues = (IChannelManagerCommon)value[BLConsts.eConfigPages.ChannelPage][0];
                if (IsDelaySensitivityFeatureVisible)
                {
                    m_globalData = value[BLConsts.eConfigPages.GlobalDataPage][0] as IGlobalDataBts;
                }

                if (value[BLConsts.eConfigPages.ChannelPage].Count > 1)
                {
                    WiMaxConfigViewModel.ShareDataHelper = (BtsPageDataHelper)SharedDataHelper;
                    WiMaxConfigViewModel.Init((IWiMax)value[BLConsts.eConfigPages.ChannelPage][1]);
                }
                InitPageFields();
            }
        }

        /// <summary>
        /// True only for a direct CPE that is a mobility device in mobile CPE mode. After a
        /// bandwidth change, AddDirtyValuestToSetList then writes an all-allowed string.
        /// </summary>
        private bool IsResetAllowableChannelsRequired
        {
            get
            {
                return m_device is ICpeDirect
                    && m_device is IMobilityDevice
                    && (((IMobilityDevice)m_device).MobilityTypeInCpe == BLConsts.MobilityTypes.MobileCpeMode);
            }
        }

        public List<string> DefaultChannelListView
        {
            get { return m_defaultChannelList; }
        }

        public IList<IChannel> ChannelsList
        {
            get { return m_channelsList; }
            set
            {
                m_channelsList = value;
                NotifyOfPropertyChange(() => ChannelsList);
            }
        }

        public double OtherChannelMinView
        {
            get
            {
                return m_otherMinChannel;
            }
            set
            {
                m_otherMinChannel = value;
                NotifyOfPropertyChange(() => OtherChannelMinView);
            }
        }

        public double OtherChannelMaxView
        {
            get
            {
                return m_otherMaxChannel;
            }
            set
            {
                m_otherMaxChannel = value;
                NotifyOfPropertyChange(() => OtherChannelMaxView);
            }
        }

        /// <summary>
        /// With the Other editor visible, the value becomes the operation channel, and with ACS off
        /// the allowability list shrinks to matching channels. When the editor is hidden, only the
        /// stored value changes.
        /// </summary>
        public double OtherChannelCurrentView
        {
            get
            {
                return m_otherCurrentChannel;
            }
            set
            {
                m_otherCurrentChannel = value;
                if (m_isOtherVisible)
                {
                    m_operationChannel = value.ToString();
                    if (!IsACSEnabled)
                    {
                        OnSpecificChannelSelected(value);
                    }
                }

                NotifyOfPropertyChange(() => OtherChannelCurrentView);
            }
        }

        public ObservableCollection<double> AllowedChannelsValues
        {
            get { return _allowedChannelsValues; }
        }

        public string OperationChannelView
        {
            // Example: if "5745" is in the internal default list, the getter returns "5745"; a
            // channel of 5750 that is not in the list returns "Other".
            get
            {
                if (m_defaultChannelListInternal.Contains(m_operationChannel))
                    return m_operationChannel;
                else
                    return CHANNEL_SELECTION_OTHER;
            }
            // Choosing "Other" only shows the editor on base stations and leaves
            // m_operationChannel as it was. Any other value becomes the operation channel and is
            // parsed as a double.
            set
            {
                if (value == CHANNEL_SELECTION_OTHER)
                {
                    VisibilityOtherView = m_bIsBTS;
                }
                else
                {
                    m_operationChannel = value;
                    VisibilityOtherView = false;
                    if (!IsACSEnabled)
                    {
                        OnSpecificChannelSelected(double.Parse(value));
                    }
                }

                // Runs after every selection. While the Other editor is visible, this also
                // rewrites m_operationChannel to the model frequency through that property's
                // setter.
                OtherChannelCurrentView = m_initialValues.Frequency;
                NotifyOfPropertyChange(() => OperationChannelView);
            }
        }

        /// <summary>
        /// Stores the bandwidth and updates base-station features. It then replaces the model's
        /// channel list and the working list with clones of the matching bandwidth's channels, and
        /// recomputes the Other range.
        /// </summary>
        public int ChannelBandwidthView
        {
            get { return m_channelBandwidth; }
            set
            {
                m_channelBandwidth = value;

                if (m_device is IBts)
                {
                    // On a base station, any bandwidth change turns ACS on. Setting it to true
                    // leaves allowability untouched; only setting it to false resets the list.
                    IsACSEnabled = true;
                    if (IsWiMaxSupported && IsPageSelected)
                    {
                        _wiMaxConfig.CheckWimaxAlerts(m_channelBandwidth);
                    }
                    if (IsAtpcSupported)
                    {
                        var bsSector = m_device as IBtsSector;
                        // ATPC rates depend on bandwidth, so the rate list is fetched again and
                        // both ATPC properties are raised.
                        _atpcRatesRss = bsSector.Atpc.GetRatesRssList(m_channelBandwidth);
                        NotifyOfPropertyChange(() => AtpcRatesRss);
                        NotifyOfPropertyChange(() => AtpcRate);
                    }
                } 

                //ChannelBandwidth changed - need to update the channels
                try
                {
                    // Takes the entry whose CbwValue equals the new bandwidth, or else the last
                    // entry. Example: entries 10, 20 and 40 with value 30 pick the 40 entry, the
                    // last one. With an empty m_cbwList, the model's list stays as it is.
                    if (m_cbwList.Count > 0)
                    {
                        m_initialValues.ChannelsList = m_cbwList.Any(a => a.CbwValue == value) ? m_cbwList.First(a => a.CbwValue == value).ChannelsList.Select(a => a.Clone()).ToList() : m_cbwList[m_cbwList.Count - 1].ChannelsList.Select(a => a.Clone()).ToList();
                    }
                    ChannelsList = m_initialValues.ChannelsList.Select(a => a.Clone()).ToList();
                }
                catch (Exception err)
                {
                    // Failures are logged and not rethrown; the notification and
                    // UpdateAllowedValues below still run.
                    ErrorLogger.addToLog(err.StackTrace, err.Message);
                }

                NotifyOfPropertyChange(() => ChannelBandwidthView);

                // Channel values are used unscaled for the "Other" range. This matches the scale
                // of the operation channel and of the internal default list.
                UpdateAllowedValues(m_channelsList.Select(c => c.Value).ToList());
            }
        }

        /// <summary>
        /// While on, IsValid is computed from IsErrorOnPage, and InitPageFields forces ACS on.
        /// </summary>
        public bool IsDFSOn
        {
            get { return m_bIsDFSOn; }
            set
            {
                m_bIsDFSOn = value;
                NotifyOfPropertyChange(() => IsDFSOn);
            }
        }

        /// <summary>
        /// Turning ACS off leaves only channels equal to the operation channel allowable and hides
        /// the alert, so m_operationChannel must parse as a double at that point.
        /// </summary>
        public bool IsACSEnabled
        {
            get { return m_bIsACSEnabled; }
            set
            {
                m_bIsACSEnabled = value;
                if (!m_bIsACSEnabled)
                {
                    OnSpecificChannelSelected(double.Parse(m_operationChannel));
                    IsAlertVisible = false;
                }
                NotifyOfPropertyChange(() => IsACSEnabled);
            }
        }

        public bool IsACSSupported
        {
            get { return m_bIsACSSupported; }
            set
            {
                m_bIsACSSupported = value;
                NotifyOfPropertyChange(() => IsACSSupported);
            }
        }

        public bool VisibilityOtherView
        {
            get { return m_isOtherVisible; }
            set
            {
                m_isOtherVisible = value;
                NotifyOfPropertyChange(() => VisibilityOtherView);
            }
        }

        /// <summary>
        /// True only for a base station in either alignment state whose operation channel is not
        /// allowable in the working list.
        /// </summary>
        private bool IsResync
        {
            get
            {
                if (m_device is IBts)
                {
                    BLConsts.eBtsStates status = (m_device as IBts).Status;
                    return (status == BLConsts.eBtsStates.AlignmentWithoutSync || status == BLConsts.eBtsStates.AlignmentWithSync) && !IsOperatingChannelAllowable();
                }
                return false;
            }
        }

        /// <summary>
        /// With DFS on, validity comes live from IsErrorOnPage, which may also update the alert.
        /// Otherwise the stored flag is returned; the constructor seeds it from IsConfig.
        /// </summary>
        internal override bool IsValid
        {
            get
            {
                if (IsDFSOn)
                {
                    return !IsErrorOnPage;
                }
                return m_bIsValid;
            }
            set
            {
                m_bIsValid = value;
                NotifyOfPropertyChange(() => IsValid);
            }
        }

        /// <summary>
        /// Bandwidth entries used by the bandwidth setter and by InitDefaultList; the private
        /// setter raises change notification.
        /// </summary>
        public IList<IChannelBandwith> CbwList
        {
            get
            {
                return m_cbwList;
            }
            private set
            {
                m_cbwList = value;
                NotifyOfPropertyChange(() => CbwList);
            }
        }

        /// <summary>
        /// The constructor sets it true for base stations only. It gates the channel alerts in
        /// IsErrorOnPage and the row height.
        /// </summary>
        public bool VisibilityChannelView { set; get; }

        #endregion // Public Properties

        #region Public commands

        /// <summary>
        /// Backs CheckCommand. It sets every channel's allowability to the argument and hides the
        /// alert. Raising IsErrorOnPage then makes the view read it again, which recomputes the
        /// alert.
        /// </summary>
        private void Check(bool isCheck)
        {
            ChannelsList.ForEach(a => { a.IsAllowable = isCheck; });

            IsAlertVisible = false;
            NotifyOfPropertyChange(() => IsErrorOnPage);
        }
        #endregion // Public commands

        public bool IsAlertVisible
        {
            get { return m_isAlertVisible; }
            set
            {
                m_isAlertVisible = value;
                NotifyOfPropertyChange(() => IsAlertVisible);
            }
        }

        public bool IsCbwNotSupported
        {
            get { return !Model.Support.VlanSuppoted; }
        }

        /// <summary>
        /// Bandwidth is editable on any base station, and on direct or PTP CPEs only while their
        /// link is up. StateChanged raises this again after each state transition.
        /// </summary>
        public bool CbwConfigurationEnabled
        {
            get
            {
                if (!(m_device is IBts) && !(m_device is ICpeDirect && (m_device as ICpeDirect).LinkState == BLConsts.eCpeStates.LinkUp) && !(m_device is ICpePtp && (m_device as ICpePtp).LinkState == BLConsts.eCpeStates.LinkUp))
                {
                    return false;
                }
                return true;
            }
        }

        public string ValidationAlert
        {
            get { return _validationAlert; }
            private set
            {
                _validationAlert = value;
                NotifyOfPropertyChange(() => ValidationAlert);
            }
        }

        /// <summary>
        /// Only the bandwidth is compared with the model here.
        /// </summary>
        protected override bool IsCbwDirty
        {
            get { return !(m_channelBandwidth == m_initialValues.ChannelBW); }
        }

        #region Commands

        /// <summary>
        /// Routes a bool command parameter to Check.
        /// </summary>
        public ICommand CheckCommand
        {
            get { return ActionCommand<bool>.Do(Check); }
        }

        #endregion // Commands


        #region ctor
        /// <summary>
        /// The lists and the allowed-values collection are created before any setter that may read
        /// them. Base stations get the Other editor and the channel view.
        /// </summary>
        public ChannelViewModel(IDevice device) : base(device)
        {
            m_defaultChannelList = new List<string>();
            m_defaultChannelListInternal = new List<string>();
            m_bIsBTS = device is IBts;
            _allowedChannelsValues = new ObservableCollection<double>();
            IsACSSupported = false;
            if (m_bIsBTS)
            {
                VisibilityOtherView = true;
                IBts bts = device as IBts;
                if (bts != null && bts.Support.HssSupported && !IsDFSOn)
                {
                    IsACSSupported = true;
                }
                VisibilityChannelView = true;
            }
            // Initial validity is IsConfig; IsValid uses it while DFS is off.
            m_bIsValid = IsConfig;
            m_wizardFirstTimeOpened = true;
            AddEvents();
            // Resolved once here. It is flagged after allowable channels are reset for a mobile
            // CPE.
            _configurationPagesService = (IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>()).Service<IConfigurationPagesService>();
        }
        #endregion // ctor

        /// <summary>
        /// Commits the page by copying bandwidth, frequency, a cloned channel list and the
        /// threshold into the model, so later dirty checks compare against them. ACS is derived
        /// again from the committed list: three ticked channels turn it on, while one turns it off,
        /// which also narrows allowability to the operation channel.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            m_wizardFirstTimeOpened = false;
            m_initialValues.ChannelBW = m_channelBandwidth;
            // m_operationChannel must parse as a number here.
            m_initialValues.Frequency = Convert.ToDouble(m_operationChannel);
            SectorIdControl.UpdateInitialValues();
            m_initialValues.ChannelsList = m_channelsList.Select(a => a.Clone()).ToList();
            IsACSEnabled = GetNumOfAllowableChannels() >= MIN_NUM_OF_ACS_ALLOWED_CHANNELS;
            m_initialValues.IsAcsEnabled = IsACSEnabled;

            if (IsDelaySensitivityFeatureVisible && m_bIsBTS && m_globalData != null)
            {
                m_globalData.DelaySensitivity = CurrentDelaySensitivity;
            }

            if (IsSecuredSyncVisible && m_globalData != null)
            {
                m_globalData.SecuritySyncType = CurrentSecuredSyncType;
            }

            if (IsUcbpSupported)
            {
                UCBPControl.ResetChanges();
            }

            if (IsThresholdForScanningSupported)
            {
                m_initialValues.ThresholdForScanning = _thresholdForScanning;
            }
        }

        /// <summary>
        /// Queues alerts for pending changes and sets IsResyncRequired. The bandwidth, channel and
        /// resync alerts exclude each other, in that order of priority. Nothing is queued while a
        /// base station is in BwitchInFlightState.
        /// </summary>
        internal override void CreateWarningMessage()
        {
            bool channelChanged = false;
            bool operationChannelChanged = false;
            bool sectorIdChanged = false; ;
            bool threshholdForScanningChanged = false;

            if (m_device is IBts)
            {
                IBts bts = m_device as IBts;
                if (bts.Status == BLConsts.eBtsStates.BwitchInFlightState)
                {
                    return;
                }
            }

            bool bSector = IsInterSector(m_device);
            // isPtp holds for a PTP base station whose CPE is not accessible, and isPmp for a
            // sector base station with at least one inaccessible CPE. Either one selects the
            // changePmpChannel alert over the generic CPE bandwidth alert.
            var isPtp = m_device is IBtsPtp && IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer && !IoC.Get<IDataAccess>().PtpDataLayer.Cpe.IsAccessible;
            var isPmp = m_device is IBts && IoC.Get<IDataAccess>().DataLayer is ISector && IoC.Get<IDataAccess>().Sector.Cpes.Any(a => !a.IsAccessible);

            if (m_channelBandwidth != m_initialValues.ChannelBW)
            {
                if (m_bIsBTS)
                {
                    string hssAlerts = ConfigurationViewModel.CheckHssConditions(m_device as IBts, m_channelBandwidth);
                    if (!String.IsNullOrEmpty(hssAlerts))
                    {
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.hssCheckConditions, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Warning, hssAlerts);
                    }
                }

                if (isPtp || isPmp)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.changePmpChannel, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Minor, "");
                }
                else
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.Change_Channel_BW_required_for_CPE_may_take_over_1_minute, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Minor, "");
                }

                if (m_device is IBts)
                {
                    // Only base stations mark the apply as delayed after a bandwidth change.
                    IsDelayed = true;
                }

                channelChanged = true;
            }
            else if (!m_operationChannel.Equals(m_initialValues.Frequency.ToString()))
            {
                // A channel-only change raises an alert only when some CPE is reachable: any CPE
                // in a sector, or the PTP CPE.
                bool isPtpCpeLinkUp = m_device is IBtsPtp && IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer && IoC.Get<IDataAccess>().PtpDataLayer.Cpe.IsAccessible;
                if (((m_device is IBts && IoC.Get<IDataAccess>().DataLayer is ISector && IoC.Get<IDataAccess>().Sector.Cpes.Any(a => a.IsAccessible)) || isPtpCpeLinkUp))
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.changeOperationChannel, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Minor, "");
                }
                operationChannelChanged = true;
            }
            else if (IsResync)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.Resync, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Minor, "");
            }

            if (IsDisableRealignmentOnStartupRequired)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.DisableRealignmentOnStartup, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Minor, "");
            }

            // A sector ID change adds to the resync decision only on CPEs.
            if (SectorIdControl.IsDirty)
            {
                sectorIdChanged = m_device is ICpe ? true : false;
            }

            if (WiMaxConfigViewModel != null && IsWiMaxSupported)
            {
                // The WiMax view model reports through the out argument whether the scanning
                // threshold changed, which also counts toward resync.
                string msg = WiMaxConfigViewModel.CreateWarningMessage(m_channelBandwidth, out threshholdForScanningChanged);
                if (!String.IsNullOrEmpty(msg))
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.WiMaxBsConfigWarningAlarm, GlobalConsts.eNodeNames.ConnectionLevel, GlobalConsts.eSeverities.Major, msg);
                }
            }

            IsResyncRequired = (operationChannelChanged || channelChanged || IsResync || sectorIdChanged || threshholdForScanningChanged);
        }

        internal override void StateChanged(object sender, TransitionCompletedEventArgs e)
        {
            NotifyOfPropertyChange(() => CbwConfigurationEnabled);
        }

        /// <summary>
        /// Writes each changed setting to the device, then lets the base class add its own writes.
        /// </summary>
        protected override void AddDirtyValuestToSetList()
        {
            if (m_device is IBts)
            {
                //Handle Channel parameters
                if (IsAllowableChannelsDirty() || !m_operationChannel.Equals(m_initialValues.Frequency.ToString()))
                {
                    // BuildAllowableChannelsString guarantees at least one '1' by allowing the
                    // first channel when none is. It may therefore change the working list as a
                    // side effect.
                    string allowableChannelsStr = BuildAllowableChannelsString();

                    if (!String.IsNullOrEmpty(allowableChannelsStr) && allowableChannelsStr.Contains(ALLOWABLE_CHANNEL_CHAR))
                    {
                        m_device.SetAttributeData(MibAttributes.ChannelAllowabilityStr, allowableChannelsStr);
                        // Runs only after the allowability string was written, so CPEs in
                        // alignment follow the same channel choice.
                        SetFreqForCpeWhenInAlignment(m_operationChannel);
                    }
                }
            }

            if (m_channelBandwidth != m_initialValues.ChannelBW)
            {
                //Set "Channel BW" value to the device
                int cbwToMib = m_channelBandwidth * 1000;
                m_device.SetAttributeData(MibAttributes.ChannelBW, cbwToMib);
                // After a bandwidth change, the data layer's allowable channels are reset. A
                // mobile CPE additionally gets every position allowed, and the service is told
                // this was done.
                IoC.Get<IDataAccess>().DataLayer.ResetAllowableChannels();
                if (IsResetAllowableChannelsRequired)
                {
                    var allAllowableChannelsStr = BuildAllAllowableChannelsString();
                    m_device.SetAttributeData(MibAttributes.ChannelAllowabilityStr, allAllowableChannelsStr);
                    _configurationPagesService.IsResetAllowableChannelsDone = true;
                }
            }

            if (VisibilitySectorIdView && SectorIdControl.IsDirty)
            {
                m_device.SetAttributeData(MibAttributes.SectorId, SectorIdControl.FullSectorId);
            }


            if (IsDelaySensitivityFeatureVisible && m_globalData != null && m_globalData.DelaySensitivity != CurrentDelaySensitivity)
            {
                // Delay sensitivity is sent as its integer value.
                m_device.SetAttributeData(MibAttributes.DelaySensitivity, (int)CurrentDelaySensitivity);
            }

            if (IsUcbpSupported && UCBPControl.IsDirty)
            {
                // Only the UCBP values that changed are written.
                if (UCBPControl.IsSharingPercentageDirty)
                {
                    m_device.SetAttributeData(MibAttributes.UcbpSharingPercentage, UCBPControl.SharingPercentage);
                }
                if (UCBPControl.IsMinCsLengthDirty)
                {
                    m_device.SetAttributeData(MibAttributes.UcbpMinCSLength, UCBPControl.MinCSLengthValue);
                }
            }

            if (IsThresholdForScanningSupported && m_initialValues.ThresholdForScanning != ThresholdForScanning)
            {
                m_device.SetAttributeData(MibAttributes.MobilityRssThresholdInCpe, ThresholdForScanning);
            }

            // The secured sync type is sent as its integer value.
            if (IsSecuredSyncVisible && m_globalData != null && m_globalData.SecuritySyncType != CurrentSecuredSyncType)
            {
                m_device.SetAttributeData(MibAttributes.HbsAirSecuredSyncType, (int)CurrentSecuredSyncType);
            }

            base.AddDirtyValuestToSetList();
        }

        /// <summary>
        /// Returns a string as long as the template with every position '1'; for example, a
        /// five-position template gives "11111".
        /// </summary>
        private string BuildAllAllowableChannelsString()
        {
            char[] allowableChars = m_AllowableChannelsStr.ToCharArray();

            m_AllowableChannelsStr.For((a, i) => { allowableChars[i] = ALLOWABLE_CHANNEL_CHAR; });

            return new string(allowableChars);
        }


        /// <summary>
        /// Sets CbwList before ChannelBandwidthView, whose setter loads channels from it, and
        /// before InitDefaultList, which reads its first entry. A VLAN-capable base station in
        /// either alignment state uses the common bandwidth list.
        /// </summary>
        protected override void InitPageFields()
        {
            base.InitPageFields();
            int totalNumOfChannelsInRange;
            if (m_device is IBts && m_device.Support.VlanSuppoted)
            {
                BLConsts.eBtsStates status = (m_device as IBts).Status;
                CbwList = status == BLConsts.eBtsStates.AlignmentWithoutSync || status == BLConsts.eBtsStates.AlignmentWithSync ? ((IChannelManagerBts)m_initialValues).CommonCbwList : m_initialValues.CbwList;
            }
            else
            {
                CbwList = m_initialValues.CbwList;
            }

            // Runs the bandwidth setter, which on base stations also turns ACS on; IsACSEnabled is
            // set again at the end of this method.
            ChannelBandwidthView = m_initialValues.ChannelBW;

            InitDefaultList();


            // Must be set before the OperationChannelView setter runs below.
            m_operationChannel = m_initialValues.Frequency.ToString();
            if (m_defaultChannelListInternal.Contains(m_operationChannel))
            {
                // The setter also sets Other visibility, and with ACS off it narrows allowability.
                // That narrowing acts on the list that ChannelsList replaces further down.
                OperationChannelView = m_initialValues.Frequency.ToString();
            }
            else
            {
                OperationChannelView = CHANNEL_SELECTION_OTHER;
            }

            OtherChannelCurrentView = m_initialValues.Frequency;
            ChannelResolution = m_initialValues.Resolution;
            // Example: Min 5000, Max 5100 and Resolution 5 give 1 + 100/5 = 21 positions, so the
            // template is 21 '0' characters.
            totalNumOfChannelsInRange = (int)(1 + (m_initialValues.MaxFrequency - m_initialValues.MinFrequency) / m_initialValues.Resolution);
            m_AllowableChannelsStr = new string(NOT_ALLOWABLE_CHANNEL_CHAR, totalNumOfChannelsInRange);

            ChannelsList = m_initialValues.ChannelsList.Select(a => a.Clone()).ToList();
            // DFS state comes from the device's global data, not from the page model.
            IsDFSOn = m_device.GlobalData.IsDFSOn;
            // On a first wizard opening outside config mode, the model starts with ACS off; DFS
            // still forces it on below.
            if (m_wizardFirstTimeOpened && !IsConfig)
            {
                m_initialValues.IsAcsEnabled = false;
            }
            // ACS is on whenever DFS is. Setting it off here resets allowability to the operation
            // channel.
            IsACSEnabled = IsDFSOn || m_initialValues.IsAcsEnabled;

            if (IsThresholdForScanningSupported)
            {
                _thresholdForScanning = m_initialValues.ThresholdForScanning;
            }
        }

        /// <summary>
        /// Writes only to devices that support automatic realignment.
        /// </summary>
        private void ModifyReAlignmentAttrIfNeed(IDevice device, int valueToSet)
        {
            if (device.Support.AutoReAlignmentSupported)
            {
                device.SetAttributeData(MibAttributes.ReAlignmentOnStartup, valueToSet);
            }
        }

        /// <summary>
        /// After the base behavior, each CPE with realignment on startup enabled gets realignment
        /// disabled when ACS is on, or the new operation channel when ACS is off. Each then gets a
        /// forced download request.
        /// </summary>
        protected override void SetFreqForCpeWhenInAlignment(string operationChannel)
        {
            base.SetFreqForCpeWhenInAlignment(operationChannel);
            if (m_device is IBtsSector)
            {
                if (IoC.Get<IDataAccess>().Sector.Cpes.Any(a => a.Antenna.IsReAlignmentOnStartupEnabled))
                {
                    var cpeList = IoC.Get<IDataAccess>().Sector.Cpes.Where(a => a.Antenna.IsReAlignmentOnStartupEnabled).ToList();
					if (m_bIsACSEnabled)
					{
						cpeList.ForEach(cpe => 
                        { 
                            ModifyReAlignmentAttrIfNeed(cpe, DISABLE_REALIGNMENT_ON_STARTUP);
                        });
					}
					else
					{
						cpeList.ForEach(cpe =>
					    {
					        cpe.SetAttributeData(MibAttributes.OperationChannel, operationChannel);
					    });
					}
                    cpeList.ForEach(cpe => cpe.SetDataRequest(BLConsts.eMPBLInterrupts.ForceDownload));
                }
            }
            // The PTP case applies the same choice to the single CPE of the PTP data layer.
            if (m_device is IBtsPtp && IoC.Get<IDataAccess>().PtpDataLayer.Cpe.Antenna.IsReAlignmentOnStartupEnabled)
            {
                var cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
                if (m_bIsACSEnabled)
                {
                    ModifyReAlignmentAttrIfNeed(cpe, DISABLE_REALIGNMENT_ON_STARTUP);
                }
                else
                {
                    cpe.SetAttributeData(MibAttributes.OperationChannel, operationChannel);
                }
                cpe.SetDataRequest(BLConsts.eMPBLInterrupts.ForceDownload);
            }
        }

        /// <summary>
        /// Builds both lists from the first bandwidth entry's default channels. Example: 5745 adds
        /// "5745" internally and "5.745" for display, in the current culture's number format.
        /// "Other" is appended even when no defaults exist.
        /// </summary>
        private void InitDefaultList()
        {
            // Add the list of channels based on the specific cbw (default channels)
            m_defaultChannelList.Clear();
            m_defaultChannelListInternal.Clear();
			if (m_cbwList.Count > 0)
			{
				foreach (double channelValue in m_cbwList[0].ChannelsList.Where(items => items.IsDefault).Select(items => items.Value).ToList())
				{
					m_defaultChannelListInternal.Add(channelValue.ToString());
                    m_defaultChannelList.Add(String.Format("{0:0.000}", channelValue / 1000));
				}
			}
            m_defaultChannelList.Add(CHANNEL_SELECTION_OTHER);
        }

        /* checks if the user made any changes to the channels matrix in the channels page*/
        private bool IsAllowableChannelsDirty()
        {
            bool isDirty = false;
            // Compares position by position up to the shorter list and ignores extra entries;
            // lists of 10 and 8 compare only the first 8.
            int listsLengthToCheck = m_channelsList.Count;

            if (m_channelsList.Count != m_initialValues.ChannelsList.Count)
            {
                listsLengthToCheck = Math.Min(m_channelsList.Count, m_initialValues.ChannelsList.Count);
            }

            bool bChannelAllowability;
            bool bInitialValue;
            for (int ChannelIndex = 0; ChannelIndex < listsLengthToCheck; ChannelIndex++)
            {
                bChannelAllowability = m_channelsList.ElementAt(ChannelIndex).IsAllowable;
                bInitialValue = m_initialValues.ChannelsList.ElementAt(ChannelIndex).IsAllowable;
                if (!bChannelAllowability.Equals(bInitialValue))
                {
                    isDirty = true;
                    break;
                }
            }
            return isDirty;
        }

        /* builds the allowability string; if no channel is allowable, the first channel is made allowable*/
        private string BuildAllowableChannelsString()
        {
            // Each allowable channel puts '1' at its Index in a copy of the template, so every
            // Index must lie within the template length.
            char[] allowableChars = m_AllowableChannelsStr.ToCharArray();
            if (m_channelsList.Any(channel => channel.IsAllowable))
            {
                m_channelsList.ForEach(channel =>
                {
                    if (channel.IsAllowable)
                    {
                        allowableChars[channel.Index] = ALLOWABLE_CHANNEL_CHAR;
                    }
                });
            }
            else
            {
                // The first channel is also marked in the working list, so the page matches the
                // string written.
                m_channelsList[0].IsAllowable = true;
                allowableChars[m_channelsList[0].Index] = ALLOWABLE_CHANNEL_CHAR;
            }

            return new string(allowableChars);
        }

        /* update the channels matrix checkBoxesIsAllowable according to the selected channel */
        private void OnSpecificChannelSelected(double p_lSelectedChannelFrequency)
        {
            // Uses exact double equality. Every equal channel becomes allowable and all others
            // not, so a value that matches none leaves nothing allowable.
            if (m_channelsList != null && m_channelsList.Count > 0)
            {
                for (int channelIndex = 0; channelIndex < m_channelsList.Count; channelIndex++)
                {
                    if (m_channelsList.ElementAt(channelIndex).Value == p_lSelectedChannelFrequency)
                    {
                        m_channelsList.ElementAt(channelIndex).IsAllowable = true;
                    }
                    else
                    {
                        m_channelsList.ElementAt(channelIndex).IsAllowable = false;
                    }
                }
            }
        }

        private bool IsOperatingChannelAllowable()
        {
            bool isAllowed = false;
            // The "Other" text never counts as allowable. The channel is rounded to three decimals
            // and compared exactly; if several channels match, the last one's flag wins.
            if (!m_operationChannel.Equals(CHANNEL_SELECTION_OTHER))
            {
                if (m_channelsList != null && m_channelsList.Count > 0)
                {
                    double chanNumMHz = Math.Round(double.Parse(m_operationChannel), 3);
                    for (int channelIndex = 0; channelIndex < m_channelsList.Count; channelIndex++)
                    {
                        if (m_channelsList.ElementAt(channelIndex).Value == chanNumMHz)
                        {
                            isAllowed = m_channelsList.ElementAt(channelIndex).IsAllowable;
                        }
                    }
                }
            }

            return isAllowed;
        }

        private int GetNumOfAllowableChannels()
        {
            // A null or empty list gives 0.
            int numOfAllowableChannels = 0;
            if (m_channelsList != null && m_channelsList.Count > 0)
            {
                for (int channelIndex = 0; channelIndex < m_channelsList.Count; channelIndex++)
                {
                    if (m_channelsList.ElementAt(channelIndex).IsAllowable)
                    {
                        numOfAllowableChannels++;
                    }
                }
            }
            return numOfAllowableChannels;
        }

        private void UpdateAllowedValues(List<double> newValues)
        {
            // Takes the first and last values as the Other range, relying on list order; [5735,
            // 5745, 5805] gives min 5735 and max 5805. An empty list throws at newValues[0].
            _allowedChannelsValues.Clear();
            _allowedChannelsValues.AddRange(newValues);
            OtherChannelMinView = newValues[0];
            OtherChannelMaxView = newValues[newValues.Count - 1];
            NotifyOfPropertyChange(() => AllowedChannelsValues);
            NotifyOfPropertyChange(() => OtherChannelMinView);
            NotifyOfPropertyChange(() => OtherChannelMaxView);
        }
	
		#region Event handling

        private void AddEvents()
        {
            // Subscribes only for base stations; RemoveEvents mirrors this condition so Dispose
            // detaches the same handler.
            if (m_device != null && m_device is IBts)
            {
                ((IBts)m_device).ChannelManager.PropertyChanged += ChannelManager_PropertyChanged;
            }
        }

        private void RemoveEvents()
        {
            if (m_device != null && m_device is IBts)
            {
                ((IBts)m_device).ChannelManager.PropertyChanged -= ChannelManager_PropertyChanged;
            }
        }


        void ChannelManager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // In config mode with ACS on, a device-side Frequency that differs from the shown
            // selection becomes both the operation channel and the model baseline, so it does not
            // make the page dirty.
            if (IsConfig && e.PropertyName.Equals("Frequency") && m_device != null && m_device is IBts)
            {
                String updatedFrequency = ((IBts)m_device).ChannelManager.Frequency.ToString();
           
                if (IsACSEnabled && !OperationChannelView.Equals(updatedFrequency))
                {
                    m_operationChannel = updatedFrequency.ToString();
                    m_initialValues.Frequency = ((IBts)m_device).ChannelManager.Frequency;
                    if (m_defaultChannelListInternal.Contains(m_operationChannel))
                    {
                        // Going through the setter updates Other visibility and the Other value as
                        // a manual choice would.
                        OperationChannelView = updatedFrequency;
                    }
                    else
                    {
                        OperationChannelView = CHANNEL_SELECTION_OTHER;
                    }
                }
            }
        }

        public override void Dispose()
        {
            // Unsubscribes before base disposal.
            RemoveEvents();
            base.Dispose();
        }
		#endregion

        /// <summary>
        /// True when any CPE in the data layer has realignment on startup enabled, ACS was off in
        /// the committed model, and more than one channel is currently allowable.
        /// </summary>
        public bool IsDisableRealignmentOnStartupRequired
        {
            get
            {
                return IoC.Get<IDataAccess>().DataLayer.GetDevicesProperties(d => d is ICpe && (d as ICpe).Antenna.IsReAlignmentOnStartupEnabled, d => d.Name).Any()
                    && !m_initialValues.IsAcsEnabled
                    && GetNumOfAllowableChannels() > 1;
            }
        }
            /// <summary>True when the unit is the base station of a sector (point-to-multipoint) data layer.</summary>
        private static bool IsInterSector(IDevice device)
        {
            return device is IBts && IoC.Get<IDataAccess>().DataLayer is ISector;
        }
    }
}
