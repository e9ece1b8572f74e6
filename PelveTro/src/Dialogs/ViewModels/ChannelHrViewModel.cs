/*
 * Backs the dynamic channel page of a device configuration dialog: it loads the page's starting
 * values, shows and edits them, compares them with what was loaded to decide whether the page is
 * dirty or in error, and writes only the changed attributes back to the device. The loaded values
 * arrive through InitialValues or InitialValuesList, which store the channel manager model in
 * m_initialValues and then call InitPageFields to copy it into the bound properties. The frequency
 * short list lives in two parallel collections: DynamicChannelsList holds the values and
 * DynamicChannelListView holds one row view model per value. Rows report deletes and edits back
 * through events. After changes are applied, UpdateInitialValues copies the current values into
 * m_initialValues so the dirty checks compare against them from then on.
 */
using System;
using System.Collections.Extensions;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;

using System.Windows;

namespace PelveTro.Dialogs.ViewModels
{
    class ChannelHrViewModel : ChannelBase
    {
        #region Consts
        /// <summary>
        /// Assigned to DisplayName when the page is activated.
        /// </summary>
        private const string FEATURE_NAME = "Dynamic Channel";
        /// <summary>
        /// Upper bound on the number of short-list rows. AddRowToList and IsListFull enforce it,
        /// and BuildDynamicChannelsListToSet pads the written string against it.
        /// </summary>
        private const int CHANNELLISTSIZE = 16;
        #endregion

        #region Fields
        /// <summary>
        /// The working copy of the short-list frequencies; index i matches row i + 1 in
        /// DynamicChannelListView.
        /// </summary>
        private IList<double> m_dynamicChannelsList;

        /// <summary>
        /// The model loaded from the device. Every dirty check compares the editable fields against
        /// it, so most members assume it has been set before they run.
        /// </summary>
        private IChannelManagerHR m_initialValues;
        protected double m_operationChannel;
        private int _thresholdForScanning;
        #endregion

        #region Properties
        public IBtsSector Bts { get; private set; }

        /// <summary>
        /// Each read returns a command from ActionCommand.Do that runs AddRowToList.
        /// </summary>
        public ICommand AddRawToDynamicChannelList
        {
            get
            {
                return ActionCommand.Do(AddRowToList);
            }
        }

        public ObservableCollection<ChannelItemViewModel> DynamicChannelListView { get; set; }

        // if list is full the AddFrequency button will disable
        public bool IsListFull
        {
            get
            {
                // Returns true while fewer than 16 channels are listed and false once the cap is
                // reached, so a binding to this enables the add button only while rows can still
                // be added.
                if (CHANNELLISTSIZE <= DynamicChannelsList.Count) return false;
                else return true;
            }
        }
        public string ThresholdForScanningToolTip
        {
            get { return GlobalResource.ThresholdForScanning; }
        }

        public bool NotVisibilityRemote
        {
            // False for remote CPE devices and true for every other device type.
            get { return !(m_device is ICpeRemote); }
        }

        internal override bool IsPageDirty
        {
            get
            {
                // Before any initial values have loaded, the page never reports itself dirty.
                if (m_initialValues == null) return false;
                if (m_channelBandwidth != m_initialValues.ChannelBW || m_operationChannel != m_initialValues.Frequency) return true;

                if (VisibilitySectorIdView && SectorIdControl.IsDirty) return true;

                if (IsDelaySensitivityFeatureVisible && m_globalData != null)
                {
                    if (m_globalData.DelaySensitivity != m_currentDelaySensitivity) return true;
                }

                if (IsSecuredSyncVisible && m_globalData != null)
                {
                    if (m_globalData.SecuritySyncType != m_currentSecuritySyncType) return true;
                }

                // This compares against true explicitly, so a nullable IsUcbpSupported that is
                // null is treated as not supported.
                if (IsUcbpSupported == true && UCBPControl.IsDirty)
                    return true;

                // The ATPC rate counts only when ATPC is not disabled, so changing the rate while
                // the mode stays Disabled does not make the page dirty.
                if (IsAtpcSupported && (AtpcMode != _atpcConfig.Mode || (AtpcMode != WmuxDALIntefaces.AtpcModes.Disabled && AtpcRate != _atpcConfig.Rate)))
                    return true;

                if (WiMaxConfigViewModel != null && IsWiMaxSupported && WiMaxConfigViewModel.IsDirty)
                    return true;

                if (IsResourceAllocationRequired && BeRatio.IsDirty)
                    return true;

                if (m_globalData != null && m_globalData.Gen4BackwardsCompatibilityState != IsBackwardsCompatibilityModeEnabled)
                    return true;

                if (IsLinkQualityDetectionSupported && LinkQualityDetection.IsDirty)
                    return true;

                string errMsg;
                // An edited short list marks the page dirty only when it is also valid (no zero
                // entry and no duplicate); an invalid list is reported by IsErrorOnPage instead.
                if (IsFrequencyShortListSupported && (IsFrequencyShortListDirty() && !IsFrequencyShortListError(out errMsg)))
                    return true;

                if (IsFrequencyShortListSupported && m_initialValues.ThresholdForScanning != ThresholdForScanning)
                    return true;

                return false;
            }
        }
        /// <summary>
        /// Together with MaxThresholdForScanning, this gives a bound range of -120 to -20; the
        /// ThresholdForScanning setter does not clamp to it.
        /// </summary>
        public int MinThresholdForScanning { get { return -120; } }
        public int MaxThresholdForScanning { get { return -20; } }
        public int ThresholdForScanning
        {
            get { return _thresholdForScanning; }
            set
            {
                _thresholdForScanning = value;
                NotifyOfPropertyChange(() => ThresholdForScanning);
            }
        }
        #endregion

        #region Internal Methods

        // check if the frequency in the list and in the ViewModel are the same
        internal bool IsFrequencyShortListDirty()
        {
            // A length difference alone means dirty. For example, a loaded list of 3 compared with
            // a working list of 4 returns true without comparing any element.
            if (m_initialValues.DynamicChannelsList.Count != DynamicChannelsList.Count)
                return true;

            for (int i = 0; i < DynamicChannelsList.Count; i++)
            {
                // Elements are compared in order, so the same frequencies in a different order
                // still count as a change.
                if (m_initialValues.DynamicChannelsList[i] != DynamicChannelsList[i])
                    return true;
            }

            return false;
        }
        /// <summary>
        /// Returns true and sets errorMsg for the first rule that fails; otherwise it returns false
        /// with errorMsg empty.
        /// </summary>
        internal bool IsFrequencyShortListError(out string errorMsg)
        {
            Dictionary<double, int> dChecker = new Dictionary<double, int>();
            errorMsg = "";

            // Check empty field
            if (DynamicChannelsList.Any(ch => ch.Equals(0d)))
            {
                errorMsg = "There is empty field";
                return true;
            }

            // Count identical freqs
            foreach (double val in DynamicChannelsList)
            {
                // The dictionary counts how many times each exact value appears. For example,
                // [5800, 5810, 5800] gives 5800 -> 2 and 5810 -> 1.
                if (dChecker.ContainsKey(val))
                    dChecker[val]++;
                else
                    dChecker[val] = 1;
            }

            // Check for identical freqs
            foreach (int num in dChecker.Values)
            {
                // Any count above one fails the list, so in the example above the 5800 entry
                // triggers the duplicate message.
                if (num > 1)
                {
                    errorMsg = "You can't enter two or more identical channels";
                    return true;
                }
            }

            return false;
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                // A sector ID left empty as it was is not validated; the remaining checks below
                // still run.
                if (VisibilitySectorIdView)
                {
                    if (!SectorIdControl.FullSectorId.EqualsToAll(m_initialSectorId, String.Empty) && SectorIdControl.HaveError)
                        return true;
                }

                if (WiMaxConfigViewModel != null && IsWiMaxSupported && WiMaxConfigViewModel.IsErrorOnPage)
                    return true;

                if (IsResourceAllocationRequired && BeRatio.HasError)
                    return true;

                if (IsLinkQualityDetectionSupported && LinkQualityDetection.HasError)
                    return true;

                string errMsg;
                if (IsFrequencyShortListSupported && IsFrequencyShortListError(out errMsg))
                    return true;

                return false;
            }
        }

        internal override Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                // A null dictionary, or one without the channel manager entry, leaves every field
                // untouched and skips InitPageFields.
                if (value == null) return;
                if (!value.ContainsKey(BLConsts.eConfigPages.PAGE_INI_CHANNEL_MANAGER_HR)) return;

                m_initialValues = (IChannelManagerHR)value[BLConsts.eConfigPages.PAGE_INI_CHANNEL_MANAGER_HR];
                // Global data is loaded only when the delay sensitivity feature is visible. The
                // `as` cast leaves m_globalData null when the entry is not IGlobalDataBts, and
                // every later use checks for null.
                if (IsDelaySensitivityFeatureVisible)
                    m_globalData = value[BLConsts.eConfigPages.PAGE_INI_GLOBAL_DATA_BTS] as IGlobalDataBts;

                // The WiMax sub-model gets the shared data helper before Init is called with its
                // model.
                if (value.ContainsKey(BLConsts.eConfigPages.PAGE_INI_INIWIMAX_CPE_BTS))
                {
                    WiMaxConfigViewModel.ShareDataHelper = (BtsPageDataHelper)SharedDataHelper;
                    WiMaxConfigViewModel.Init((IWiMax)value[BLConsts.eConfigPages.PAGE_INI_INIWIMAX_CPE_BTS]);
                }

                if (value.ContainsKey(BLConsts.eConfigPages.PAGE_INI_ATPC))
                {
                    _atpcConfig = (IAtpc)value[BLConsts.eConfigPages.PAGE_INI_ATPC];
                }

                // Runs last because it reads m_initialValues and the other models assigned above.
                InitPageFields();
            }
        }
        internal override Dictionary<BLConsts.eConfigPages, List<LogoFX.Data.IModel>> InitialValuesList
        {
            set
            {
                // The first element of the channel manager entry is the channel model.
                m_initialValues = (IChannelManagerHR)value[BLConsts.eConfigPages.PAGE_INI_CHANNEL_MANAGER_HR][0];
                if (IsDelaySensitivityFeatureVisible)
                    m_globalData = value[BLConsts.eConfigPages.PAGE_INI_GLOBAL_DATA_BTS][0] as IGlobalDataBts;
                // When the list holds a second element, that element is treated as the WiMax
                // model.
                if (value[BLConsts.eConfigPages.PAGE_INI_CHANNEL_MANAGER_HR].Count > 1)
                {
                    WiMaxConfigViewModel.ShareDataHelper = (BtsPageDataHelper)SharedDataHelper;
                    WiMaxConfigViewModel.Init((IWiMax)value[BLConsts.eConfigPages.PAGE_INI_CHANNEL_MANAGER_HR][1]);
                }

                InitPageFields();
            }
        }

        public IList<double> DynamicChannelsList
        {
            get { return m_dynamicChannelsList; }
            // Raises IsListFull as well, because replacing the list can change its count.
            set
            {
                m_dynamicChannelsList = value;
                NotifyOfPropertyChange(() => DynamicChannelsList);
                NotifyOfPropertyChange(() => IsListFull);
            }
        }
        /// <summary>
        /// The selectable frequencies for each row. InitPageFields fills it with the loaded values
        /// divided by 1000, and the same list instance is handed to every ChannelItemViewModel.
        /// </summary>
        public IList<double> ChannelsList { get; private set; }

        public double OperationChannelView
        {
            get { return m_operationChannel; }
            set
            {
                m_operationChannel = value;
                NotifyOfPropertyChange(() => OperationChannelView);
            }
        }

        public int ChannelBandwidthView
        {
            get { return m_channelBandwidth; }
            set
            {
                m_channelBandwidth = value;

                // WiMax alerts are checked against the new bandwidth only while this page is
                // selected, so the load in InitPageFields does not trigger them on a page that is
                // not shown.
                if (IsWiMaxSupported && IsPageSelected)
                    _wiMaxConfig.CheckWimaxAlerts(m_channelBandwidth); 
                
                // The ATPC rate list depends on the bandwidth, so it is reloaded for the new value
                // before the AtpcRatesRss and AtpcRate notifications tell the view to read it
                // again.
                if (IsAtpcSupported)
                {
                    var bts = m_device as IBtsSector;
                    _atpcRatesRss = bts.Atpc.GetRatesRssList(m_channelBandwidth);
                    NotifyOfPropertyChange(() => AtpcRatesRss);
                    NotifyOfPropertyChange(() => AtpcRate);
                }
                NotifyOfPropertyChange(() => ChannelBandwidthView);
            }
        }

        public IList<IChannelBandwith> CbwList
        {
            get { return m_cbwList; }
            private set
            {
                m_cbwList = value;
                NotifyOfPropertyChange(() => CbwList);
            }
        }
        public bool CbwConfigurationEnabled
        {
            get
            {
                // True for any BTS. A direct or point-to-point CPE qualifies only while its link
                // state is Registered; StateChanged raises this property so the binding re-reads
                // it when the state moves.
                return (m_device is IBts ||
                        (m_device is ICpeDirect && ((m_device as ICpeDirect).LinkState == BLConsts.eCpeStates.Registered)) ||
                        (m_device is ICpePtp && (m_device as ICpePtp).LinkState == BLConsts.eCpeStates.Registered));
            }
        }
        #endregion

        protected override bool IsCbwDirty
        {
            // Compares only the bandwidth with the loaded value; it does not check whether
            // m_initialValues has been set.
            get { return m_channelBandwidth != m_initialValues.ChannelBW; }
        }

        public ChannelHrViewModel(IDevice device)
            : base(device)
        {
            // Both lists must exist before initListView runs. With the working list still empty
            // here, that call adds no rows.
            ChannelsList = new List<double>();
            DynamicChannelsList = new List<double>(); // empty list for the initialization
            DynamicChannelListView = new ObservableCollection<ChannelItemViewModel>(); // empty list for the view
            initListView();
        }

        public override void OnActivate()
        {
            // Set before base.OnActivate runs.
            DisplayName = ChannelHrViewModel.FEATURE_NAME;
            base.OnActivate();
        }

        #region Frequency Short List Message Error
        public string FrequencyShortListMessageError
        {
            get
            {
                string errorMsg;
                // The validation runs again on every read; OnChangeFrequency raises this property
                // and the visibility flag whenever a value changes.
                if (IsFrequencyShortListError(out errorMsg)) return errorMsg;
                return "";
            }
        }
        public bool IsFrequencyShortListMessageErrorVisible
        {
            get
            {
                string errorMsg;
                if (IsFrequencyShortListError(out errorMsg)) return true;
                return false;
            }
        }
        #endregion
        #region Private Methods
        // set the initial List and update the view

        private void initListView()
        {
            // The view is rebuilt from scratch, so rows are renumbered 1..n from the current list
            // order.
            DynamicChannelListView.Clear();
            // the "for" saves the last added Channels even tho the list was only initialized now
            for (int i = 0; i < DynamicChannelsList.Count; i++)
            {
                AddViewItemModel(i + 1);
            }
        }

        private void AddRowToList()
        {
            // Beyond 16 rows the command does nothing.
            if (DynamicChannelsList.Count < ChannelHrViewModel.CHANNELLISTSIZE)
            {
                // A zero placeholder is added first, so the new row is at index Count - 1.
                // AddViewItemModel receives that 1-based position, and the list stays in error
                // until the row gets a frequency.
                DynamicChannelsList.Add(0);
                AddViewItemModel(DynamicChannelsList.Count);
                NotifyOfPropertyChange(() => IsListFull);
            }
        }

        /// <summary>
        /// size is the 1-based row number, and the row's value is read from
        /// DynamicChannelsList[size - 1]. For example, size 3 reads index 2.
        /// </summary>
        private void AddViewItemModel(int size)
        {
            ChannelItemViewModel newItem = new ChannelItemViewModel(size,
                                                                    DynamicChannelsList[size - 1] ,
                                                                    ChannelsList);
            DynamicChannelListView.Add(newItem);
            newItem.onDeleteItem += OnDeleteItem;
            newItem.onChangeFrequency += OnChangeFrequency;
            // The row's own value is written back through the change handler so that the error
            // message and its visibility are recalculated for the newly shown row.
            OnChangeFrequency(size - 1, DynamicChannelsList[size - 1]);
        }

        // handle the delete item action
        private void OnDeleteItem(ChannelItemViewModel sender, int index)
        {
            // The row's index is used to remove the entry from both collections at the same
            // position. The view is then rebuilt so the remaining rows get consecutive numbers and
            // fresh handlers.
            sender.onDeleteItem -= OnDeleteItem;
            DynamicChannelListView.RemoveAt(index);
            DynamicChannelsList.RemoveAt(index);
            NotifyOfPropertyChange(() => IsListFull);
            initListView();
        }
        // handle the Change Frequency action
        private void OnChangeFrequency(int index, double valToChange)
        {
            // The row reports a 0-based index into DynamicChannelsList.
            DynamicChannelsList[index] = valToChange;
            NotifyOfPropertyChange(() => FrequencyShortListMessageError);
            NotifyOfPropertyChange(() => IsFrequencyShortListMessageErrorVisible);
        }

        #endregion

        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            // After this, the bandwidth and frequency dirty checks compare against the current
            // values and report clean until the next edit.
            m_initialValues.ChannelBW = m_channelBandwidth;
            m_initialValues.Frequency = m_operationChannel;
            SectorIdControl.UpdateInitialValues();
            // Delay sensitivity is copied back only for a BTS, while AddDirtyValuestToSetList
            // checks it for any device that shows the feature.
            if (IsDelaySensitivityFeatureVisible && m_device is IBts && m_globalData != null)
                m_globalData.DelaySensitivity = CurrentDelaySensitivity;

            if (IsSecuredSyncVisible && m_globalData != null)
                m_globalData.SecuritySyncType = CurrentSecuredSyncType;

            if (IsUcbpSupported)
                UCBPControl.ResetChanges();

            if (IsFrequencyShortListSupported)
            {
                // The existing list is cleared and refilled, not replaced, so m_initialValues
                // keeps its own list instance separate from DynamicChannelsList.
                m_initialValues.DynamicChannelsList.Clear();
                DynamicChannelsList.ForEach(a => m_initialValues.DynamicChannelsList.Add(a));
            }

            // This is guarded by IsThresholdForScanningSupported, while the dirty checks and the
            // attribute write for the threshold use IsFrequencyShortListSupported.
            if (IsThresholdForScanningSupported)
            {
                m_initialValues.ThresholdForScanning = _thresholdForScanning;
            }
        }

        internal override void CreateWarningMessage()
        {
            bool isCbwDirty = false;
            bool isOperationFreq = false;
            bool isSectorId = false;
            bool isWiMaxDirty = false;
            // A standalone BTS returns before any alert is raised, and IsResyncRequired keeps
            // whatever value it had.
            if (m_device is IBts && (m_device as IBts).Status == BLConsts.eBtsStates.StandAlone)//Odd because cbw and base on same page so no reset required
                return;
            // A non-null sector selects the sector path; otherwise the point-to-point remote
            // device decides which alerts are raised.
            if (IoC.Get<IDataAccess>().Sector != null)
            {
                if (m_channelBandwidth != m_initialValues.ChannelBW)
                {
                    // For a BTS with at least one unreachable CPE, the longer sector-wide
                    // bandwidth alert is raised. Every other case gets the CPE alert.
                    if (m_device is IBts && IoC.Get<IDataAccess>().Sector.Cpes.Any(a => !a.IsAccessible))
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                            GlobalConsts.eAlertIds.
                                Change_Channel_BW_required_for_most_of_sector_modules_may_take_over_1_minute, GlobalConsts.eNodeNames.BTS,
                            GlobalConsts.eSeverities.MINOR);
                    else
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                            GlobalConsts.eAlertIds.
                                Change_Channel_BW_required_for_CPE_may_take_over_1_minute, GlobalConsts.eNodeNames.BTS,
                            GlobalConsts.eSeverities.MINOR);
                    // Only a BTS marks the change as delayed, but the bandwidth flag below is set
                    // for every device type.
                    if (m_device is IBts)
                        IsDelayed = true;
                    isCbwDirty = true;
                }
                if (m_operationChannel != m_initialValues.Frequency)
                {
                    // On this path only a BTS raises a frequency alert: the base alert when any
                    // CPE is unreachable, otherwise the CPE alert when any CPE is reachable. A
                    // sector with no CPEs raises neither.
                    if (m_device is IBts)
                        if (IoC.Get<IDataAccess>().Sector.Cpes.Any(a => !a.IsAccessible))
                            ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                GlobalConsts.eAlertIds.Changing_Frequency_may_take_up_to_20_Sec_for_Base, 
                                GlobalConsts.eNodeNames.BTS,
                                GlobalConsts.eSeverities.MINOR);
                        else if (IoC.Get<IDataAccess>().Sector.Cpes.Any(a => a.IsAccessible))
                            ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                GlobalConsts.eAlertIds.Changing_Frequency_may_Take_0_10_Sec_for_CPE, 
                                GlobalConsts.eNodeNames.BTS, 
                                GlobalConsts.eSeverities.MINOR); 
                    if (m_device is IBts)
                        IsDelayed = true;
                    // Set for any device, including a CPE that raised no frequency alert.
                    isOperationFreq = true;
                }
            }
            else//ptp
            {
                if (m_channelBandwidth != m_initialValues.ChannelBW)
                {
                    // Mirrors the sector path, with the remote device's accessibility taking the
                    // place of the CPE scan.
                    if (m_device is IBts && !IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice.IsAccessible)
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                   GlobalConsts.eAlertIds.
                                       Change_Channel_BW_required_for_most_of_sector_modules_may_take_over_1_minute, GlobalConsts.eNodeNames.BTS,
                                   GlobalConsts.eSeverities.MINOR);
                    else
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                            GlobalConsts.eAlertIds.
                                Change_Channel_BW_required_for_CPE_may_take_over_1_minute, GlobalConsts.eNodeNames.BTS,
                            GlobalConsts.eSeverities.MINOR);
                    if (m_device is IBts)
                        IsDelayed = true;
                    isCbwDirty = true;
                }
                if (m_operationChannel != m_initialValues.Frequency)
                {
                    // Only a BTS raises a frequency alert here: the base alert when the remote
                    // device is unreachable, the CPE alert when it is reachable.
                    if (m_device is IBts && !IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice.IsAccessible)
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                     GlobalConsts.eAlertIds.Changing_Frequency_may_take_up_to_20_Sec_for_Base, GlobalConsts.eNodeNames.BTS,
                                     GlobalConsts.eSeverities.MINOR);
                    else if (m_device is IBts && IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice.IsAccessible)
                        ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                   GlobalConsts.eAlertIds.
                                       Changing_Frequency_may_Take_0_10_Sec_for_CPE, GlobalConsts.eNodeNames.BTS,
                                   GlobalConsts.eSeverities.MINOR); 
                    if (m_device is IBts)
                        IsDelayed = true;
                    isOperationFreq = true;
                }
            }
            // A changed sector ID requires a resync only when the device is a CPE.
            if (SectorIdControl.IsDirty)
                isSectorId = m_device is ICpe;
            if (WiMaxConfigViewModel != null && IsWiMaxSupported)
            {
                // The WiMax sub-model reports its own dirtiness through isWiMaxDirty and returns
                // warning text. An alert is added only when that text is not empty.
                String wiMaxWarning = WiMaxConfigViewModel.CreateWarningMessage(m_channelBandwidth,out isWiMaxDirty);
                if (!String.IsNullOrEmpty(wiMaxWarning))
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                               GlobalConsts.eAlertIds.Page_dependency_identified,
                               GlobalConsts.eNodeNames.BTS,
                               GlobalConsts.eSeverities.NORMAL,
                               wiMaxWarning);
            }
            // A resync is needed when any one of the four changes applies.
            IsResyncRequired = isCbwDirty || isOperationFreq || isSectorId || isWiMaxDirty;
        }

        internal override void StateChanged(object sender, TransitionCompletedEventArgs e)
        {
            NotifyOfPropertyChange(() => CbwConfigurationEnabled);
        }

        protected override void AddDirtyValuestToSetList()
        {
            // Only values that differ from the loaded model are queued, so an untouched page sends
            // nothing from this method.
            if (m_operationChannel != m_initialValues.Frequency)
            {
                m_device.SetAttributeData(MibAttributes.OperationChannel, m_operationChannel);
                // The new frequency is also passed, as text, to SetFreqForCpeWhenInAlignment.
                SetFreqForCpeWhenInAlignment(m_operationChannel.ToString());
            }
            if (m_channelBandwidth != m_initialValues.ChannelBW)
            {
                // The bandwidth is written multiplied by 1000; for example, 20 is sent as 20000.
                int valToConvert = m_channelBandwidth * 1000;
                m_device.SetAttributeData(MibAttributes.ChannelBW, valToConvert);
            }
            if (VisibilitySectorIdView && SectorIdControl.IsDirty)
                m_device.SetAttributeData(MibAttributes.SectorId, SectorIdControl.FullSectorId);

            if (IsDelaySensitivityFeatureVisible && m_globalData != null)
            {
                if (m_globalData.DelaySensitivity != CurrentDelaySensitivity)
                    m_device.SetAttributeData(MibAttributes.DelaySensitivity, (int)CurrentDelaySensitivity);
            }

            if (IsUcbpSupported && UCBPControl.IsDirty)
            {
                if (UCBPControl.IsSharingPercentageDirty)
                    m_device.SetAttributeData(MibAttributes.UcbpSharingPercentage, UCBPControl.SharingPercentage);

                if (UCBPControl.IsMinCsLengthDirty)
                    m_device.SetAttributeData(MibAttributes.UcbpMinCSLength, UCBPControl.MinCSLengthValue);
            }

            if (IsFrequencyShortListSupported)
            {
                string errorMsg;
                // Uses the same rule as IsPageDirty: an invalid list is never written, even when
                // it has changed.
                if (IsFrequencyShortListDirty() && !IsFrequencyShortListError(out errorMsg))
                {
                    var strToWrite = BuildDynamicChannelsListToSet();
                    m_device.SetAttributeData(MibAttributes.AirFreqShortList, strToWrite);
                }

                if (m_initialValues.ThresholdForScanning != ThresholdForScanning)
                {
                    m_device.SetAttributeData(MibAttributes.MobilityRssThresholdInCpe, ThresholdForScanning);
                }
            }

            if (IsSecuredSyncVisible && m_globalData != null)
            {
                if (m_globalData.SecuritySyncType != CurrentSecuredSyncType)
                {
                    m_device.SetAttributeData(MibAttributes.HbsAirSecuredSyncType, (int)CurrentSecuredSyncType);
                }
            }
            // The base class queues its own attributes after the ones added here.
            base.AddDirtyValuestToSetList();
        }

        internal string BuildDynamicChannelsListToSet()
        {
            // The values are joined with "|" and padded with one extra "|" for each unused slot.
            // For example, [5800, 5810] gives "5800|5810" plus 14 more separators, which is 15 in
            // all, so a full list of 16 produces the same number.
            var res = new StringBuilder(string.Join("|", DynamicChannelsList));
            // Adding "|" for notdefined channels
            for (var i = 0; i < CHANNELLISTSIZE - DynamicChannelsList.Count(); i++)
            {
                res.Append("|");
            }

            return res.ToString();
        }

        protected override void InitPageFields()
        {
            base.InitPageFields();
            if (m_device is IBts)
            {
                var status = ((IBts)m_device).Status;
                // A BTS in CommonActivation or Upgrade state offers the common bandwidth list from
                // the BTS model; every other case uses the model's own CbwList.
                CbwList = (status == BLConsts.eBtsStates.CommonActivation || status == BLConsts.eBtsStates.Upgrade) ?
                    ((IChannelManagerBtsHR)m_initialValues).CommonCbwList : ((IChannelManager)m_initialValues).CbwList;
            }
            else
                CbwList = ((IChannelManager)m_initialValues).CbwList;

            // This goes through the property setter, so the WiMax check and the ATPC rate reload
            // run for the loaded bandwidth.
            ChannelBandwidthView = ((IChannelManager)m_initialValues).ChannelBW;

            ChannelsList.Clear();
            // Each loaded channel is divided by 1000 for display; for example, 5800000 becomes
            // 5800.
            m_initialValues.ChannelsList.ForEach(a => ChannelsList.Add(a / 1000));

            if (IsFrequencyShortListSupported)
            {
                // The list instance that bindings hold is refilled in place, not replaced, so no
                // DynamicChannelsList change notification is raised here.
                DynamicChannelsList.Clear();
                m_initialValues.DynamicChannelsList.ForEach(a => DynamicChannelsList.Add(a));

                // The field is set directly, so no ThresholdForScanning notification is raised at
                // this point.
                _thresholdForScanning = m_initialValues.ThresholdForScanning;
            }

            // Rows are rebuilt only after the working list is filled, so each loaded frequency
            // gets one row.
            initListView();
            // Set last through the property so the view receives the loaded frequency.
            OperationChannelView = ((IChannelManager)m_initialValues).Frequency;
        }
    }
}
