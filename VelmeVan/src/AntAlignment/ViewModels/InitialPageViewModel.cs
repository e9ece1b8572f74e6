/*
 * Backs the first antenna-alignment page: it loads channel bandwidth, frequency, sector ID and
 * band description from the CPE device, lets the user edit them, validates them and writes changes
 * back. RequestAirData asks the device for air-interface data, and CbwInitCallback then fills the
 * lists on the UI thread. The values come either from a commissioning working order or from the
 * device's channel manager. Setting CurrentCbw rebuilds the frequency list, so bandwidth is set
 * before frequency. Continue validates band and sector ID before the alignment element continues,
 * and PerformSetData sends only changed values before running its action.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using VelmeVan.Common;

namespace VelmeVan.AntAlignment.ViewModels
{
    public class InitialPageViewModel : ObjectViewModel, IDataErrorInfo
    {
        private readonly IAntennaAlignmentElement _alignmentElement;
        private string _currentCbw;
        private string _currentFrequency;
        private string _sectorId;
        private bool _isDeviceSynchronized;
        private bool _validationEnabled;
        private string _errorMessage;
        /// <summary>
        /// Source of the current working order; a commissioning order with a positive frequency
        /// fixes both the bandwidth and frequency lists.
        /// </summary>
        private readonly IFtaSharedDataService _sharedData;
        private string _bandDescription;
        private string _bandErrorMessage;

        public ICpeDirect Device { get; set; }

        public string CurrentCbw
        {
            get
            {
                return _currentCbw;
            }

            set
            {
                _currentCbw = value;
                NotifyOfPropertyChange(() => CurrentCbw);
                // Each bandwidth change rebuilds FrequencysList and may reset CurrentFrequency;
                // InitFreqList does nothing while a commissioning order fixes the frequency.
                InitFreqList(_currentCbw);
            }
        }

        public string CurrentFrequency
        {
            get
            {
                return _currentFrequency;
            }

            set
            {
                _currentFrequency = value;
                NotifyOfPropertyChange(() => CurrentFrequency);
            }
        }

        public ObservableCollection<string> CbwList { get; set; }

        public ObservableCollection<string> FrequencysList { get; set; }

        public string ErrorMessage
        {
            get
            {
                return _errorMessage;
            }

            set
            {
                _errorMessage = value;
                NotifyOfPropertyChange(() => ErrorMessage);
            }
        }

        public string BandErrorMessage
        {
            get
            {
                return _bandErrorMessage;
            }

            set
            {
                _bandErrorMessage = value;
                NotifyOfPropertyChange(() => BandErrorMessage);
            }
        }

        /// <summary>
        /// Minimum sector ID length handed to the sector-specific validation.
        /// </summary>
        private const int MIN_LENGTH = 8;

        public bool IsInitialDataChanged
        {
            // True when frequency, bandwidth or sector ID differs from what the device currently
            // holds.
            get { return IsFreqChanged || IsChannelChanged || IsSectorIdChanged; }
        }

        internal bool IsFreqChanged
        {
            get
            {
                string currentFreq = string.Format("{0:0.000}", Device.ChannelManager.Frequency / 1000.0);
                string currentFreqHighRes = string.Format("{0:0000.00}", Device.ChannelManager.Frequency / 1000.0);
                // The device frequency is divided by 1000 and written in both list formats, e.g.
                // 3550000 gives "3550.000" and "3550.00". Matching either one counts as unchanged,
                // whichever list style filled CurrentFrequency.
                return !CurrentFrequency.Equals(currentFreq) && !CurrentFrequency.Equals(currentFreqHighRes);
            }
        }

        internal bool IsChannelChanged
        {
            get
            {
                // Compared as text, so list entries must use the same ToString form as the
                // device's ChannelBW.
                return !CurrentCbw.Equals(Device.ChannelManager.ChannelBW.ToString());
            }
        }

        public bool ValidationEnabled
        {
            get
            {
                return _validationEnabled;
            }

            set
            {
                _validationEnabled = value;
                // Raises SectorId rather than ValidationEnabled, so bindings on SectorId re-read
                // the indexer and show or clear its error.
                NotifyOfPropertyChange(() => SectorId);
            }
        }

        internal bool IsSectorIdChanged
        {
            get
            {
                // Ordinal string comparison; null against an empty string counts as changed.
                return SectorId != Device.SectorId;
            }
        }

        public string SectorId
        {
            get
            {
                return _sectorId;
            }

            set
            {
                _sectorId = value;
                NotifyOfPropertyChange(() => SectorId);
            }
        }

        public string BandDescription
        {
            get
            {
                return _bandDescription;
            }
            set
            {
                _bandDescription = value;
                NotifyOfPropertyChange(() => BandDescription);
            }
        }

        public bool IsDeviceSynchronized
        {
            get
            {
                return _isDeviceSynchronized;
            }

            set
            {
                _isDeviceSynchronized = value;
                NotifyOfPropertyChange(() => IsDeviceSynchronized);
            }
        }

        public InitialPageViewModel()
        {
            _alignmentElement = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            Device = _alignmentElement.CpeDevice;
            _sharedData = IoC.Get<IFtaSharedDataService>();
            FrequencysList = new ObservableCollection<string>();
            CbwList = new ObservableCollection<string>();
            // Any link state other than Idle counts as synchronized.
            IsDeviceSynchronized = Device.LinkState == BLConsts.eCpeStates.Idle ? false : true;
        }
        #region Public methods
        public ICommand ContinueCommand
        {
            get
            {
                // A new command is built on every get; it runs ContinueWithRecievedData.
                return ActionCommand.Do(ContinueWithRecievedData);
            }
        }

        /// <summary>
        /// Handles the response to RequestAirData's request, but the event args are never read: the
        /// values come from Device and the working order. Property and collection updates go
        /// through Dispatch.BeginOnUiThread, so bound controls change on the UI thread.
        /// </summary>
        private void CbwInitCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            try
            {
                var wo = _sharedData.CurrentOrder as ICommissionWorkingOrder;
                if (wo != null && wo.Frequency > 0)
                {
                    Dispatch.BeginOnUiThread(() =>
                    {
                        SectorId = Device.SectorId;
                        IsDeviceSynchronized = Device.LinkState == BLConsts.eCpeStates.Idle ? false : true;

                        CbwList.Clear();
                        CbwList.Add(wo.CBW.ToString());
                        // With a commissioning order, each list holds only the order's single
                        // value. CurrentCbw is set first, and its InitFreqList call returns early
                        // here, so the frequency list built next is not overwritten.
                        CurrentCbw = wo.CBW.ToString();
                        FrequencysList.Clear();
                        FrequencysList.Add(string.Format("{0:0.000}", wo.Frequency));
                        CurrentFrequency = string.Format("{0:0.000}", wo.Frequency);
                    });
                    // The sub-band request is issued outside the dispatched block;
                    // FreqIdSubBandDataCallBack then sets BandDescription or BandErrorMessage.
                    Device.GetDataRequest(BLConsts.eMPBLInterrupts.InTouchRequestGetFreqIdSubBand, FreqIdSubBandDataCallBack);
                }
                else
                {
                    Dispatch.BeginOnUiThread(() =>
                    {
                        SectorId = Device.SectorId;
                        IsDeviceSynchronized = Device.LinkState == BLConsts.eCpeStates.Idle ? false : true;

                        InitCbwList();
                        // InitCbwList already rebuilt the frequency list through the CurrentCbw
                        // setter; this call builds it again for the same bandwidth.
                        InitFreqList(CurrentCbw);
                        BandDescription = Device.BandDescription;
                    });
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }
        #endregion // Public methods
        #region Private methods
        /// <summary>
        /// Fills the bandwidth choices from the channel manager, then selects the device's
        /// bandwidth, which rebuilds the frequency list through the CurrentCbw setter.
        /// </summary>
        private void InitCbwList()
        {
            CbwList.Clear();
            foreach (var channelBW in Device.ChannelManager.CbwList)
            {
                CbwList.Add(channelBW.CbwValue.ToString());
            }

            CurrentCbw = Device.ChannelManager.ChannelBW.ToString();
        }

        /// <summary>
        /// A high-resolution channel manager supplies one flat channel list that ignores bandwidth;
        /// any other manager supplies the channels listed under currentCbw.
        /// </summary>
        private void InitFreqList(string currentCbw)
        {
            var wo = _sharedData.CurrentOrder as ICommissionWorkingOrder;
            if (wo != null && wo.Frequency > 0)
            {
                return;
            }

            var highestResCman = Device.ChannelManager as IChannelManagerHR;
            if (highestResCman != null)
            {
                UpdateChannelsListHighRes();
            }
            else
            {
                UpdateChannelsList(currentCbw);
            }
        }

        /// <summary>
        /// Each channel value is divided by 1000 and given four integer digits and two decimals,
        /// e.g. 5180000 becomes "5180.00". The device's frequency is selected if it is listed,
        /// otherwise the first entry, so at least one channel is expected.
        /// </summary>
        private void UpdateChannelsListHighRes()
        {
            FrequencysList.Clear();

            foreach (var channelValue in ((IChannelManagerHR)Device.ChannelManager).ChannelsList)
            {
                FrequencysList.Add(string.Format("{0:0000.00}", channelValue / 1000.0));
            }

            var deviceFreq = string.Format("{0:0000.00}", Device.ChannelManager.Frequency / 1000.0);
            CurrentFrequency = FrequencysList.Contains(deviceFreq) ? deviceFreq : FrequencysList.First();
        }

        private void UpdateChannelsList(string currentCbw)
        {
            // A null bandwidth returns before clearing, so the existing list is kept.
            if (currentCbw == null)
            {
                return;
            }

            // Saved before clearing, so a frequency still allowed under the new bandwidth stays
            // selected.
            var prevValue = CurrentFrequency;

            FrequencysList.Clear();
            // When no bandwidths exist, or currentCbw is not among them (logged), the list is left
            // empty.
            if (Device.ChannelManager.CbwList.Count == 0)
            {
                return;
            }

            if (!Device.ChannelManager.CbwList.Any(a => a.CbwValue.ToString().Equals(currentCbw)))
            {
                ErrorLogger.AddToLog("ERROR::InitialPageViewModel:InitFreqList", string.Format("CBW list not contains value ({0})", currentCbw));
                return;
            }

            // Only channels flagged IsAllowable are listed, each divided by 1000 with three
            // decimals, e.g. 5180000 becomes "5180.000".
            foreach (var channelValue in Device.ChannelManager.CbwList.First(a => a.CbwValue.ToString().Equals(currentCbw)).ChannelsList.Where(items => items.IsAllowable).Select(items => items.Value).ToList())
            {
                FrequencysList.Add(string.Format("{0:0.000}", channelValue / 1000.0));
            }

            // Selection order: the previous choice, then the device's frequency, then the first
            // entry.
            if (FrequencysList.Contains(prevValue))
            {
                CurrentFrequency = prevValue;
            }
            else
            {
                var deviceFreq = string.Format("{0:0.000}", Device.ChannelManager.Frequency / 1000.0);
                CurrentFrequency = FrequencysList.Contains(deviceFreq) ? deviceFreq : FrequencysList.First();
            }
        }

        private void ContinueWithRecievedData()
        {
            // Enabling validation first lets the indexer report errors to the bound fields. The
            // band is checked before the sector ID, and the first failure stops the request.
            ValidationEnabled = true;
            string errorMsg;
            if (IsErrorOnPage("BandDescription", out errorMsg))
            {
                return;
            }

            if (IsErrorOnPage("SectorId", out errorMsg))
            {
                return;
            }

            _alignmentElement.ContinueAlignmentRequest();
        }

        /// <summary>
        /// Stages attribute changes for frequency, bandwidth and sector ID, then sends them
        /// together in one SetDataRequest. The action runs after a successful write, or at once
        /// when nothing changed. On failure an error dialog is shown and the action does not run.
        /// </summary>
        public void PerformSetData(System.Action action)
        {
            bool isSetDataPerformed = false;
            bool resyncRequired = false;

            if (IsFreqChanged)
            {
                // The device value is rebuilt from the display text by dropping the dot, e.g.
                // "3550.000" becomes 3550000. High-resolution text has two decimals, so a zero is
                // appended: "3550.00" becomes "355000" plus "0". Text that fails to parse is not
                // sent.
                var frequency = CurrentFrequency.Replace(".", "");
                if (Device.ChannelManager is IChannelManagerHR)
                {
                    frequency += "0";
                }

                int tempFreq;
                if (int.TryParse(frequency, out tempFreq))
                {
                    Device.SetAttributeData(MibAttributes.OperationChannel, tempFreq);
                    isSetDataPerformed = true;
                }
            }

            int tempCbw;
            if (IsChannelChanged && int.TryParse(CurrentCbw, out tempCbw))
            {
                // The bandwidth is sent multiplied by 1000, e.g. "20" becomes 20000.
                Device.SetAttributeData(MibAttributes.ChannelBW, tempCbw * 1000);
                isSetDataPerformed = true;
            }

            if (IsSectorIdChanged)
            {
                Device.SetAttributeData(MibAttributes.SectorId, SectorId);
                isSetDataPerformed = true;
                // A sector ID change also needs an air resync once the write succeeds.
                resyncRequired = true;
            }

            if (isSetDataPerformed)
            {
                Device.SetDataRequest(BLConsts.eMPBLInterrupts.InTouchRequestPutAirInterfaceData, ev =>
                {
                    if (ev == null || ev.Error != null)
                    {
                        var msg = new FtaMessageBoxViewModel
                        {
                            IsErrorNotification = true,
                            ErrorMessage = "Unable to perform operation",
                            FeatureName = "Antenna ALignment"
                        };

                        IoC.Get<IWindowManager>().ShowDialog(msg);
                        return;
                    }

                    // The resync is skipped when the link is Idle. Otherwise AirResync is set and
                    // sent with the alignment-data request, and the action waits for that response
                    // without checking its error.
                    if (resyncRequired && Device.LinkState != BLConsts.eCpeStates.Idle)
                    {
                        Device.SetAttributeData(MibAttributes.AirResync, 1);
                        Device.SetDataRequest(BLConsts.eMPBLInterrupts.InTouchRequestAlignmentDataForLink, a =>
                        {
                            if (action != null)
                            {
                                action();
                            }
                        });
                    }
                    else
                    {
                        if (action != null)
                        {
                            action();
                        }
                    }
                });
            }
            else
            {
                if (action != null)
                {
                    action();
                }
            }
        }

        /// <summary>
        /// Starts loading the page; the results arrive in CbwInitCallback.
        /// </summary>
        public void RequestAirData()
        {

            {
                Device.GetDataRequest(BLConsts.eMPBLInterrupts.InTouchRequestGetAirInterfaceData,
                    CbwInitCallback);
            }
        }

        /// <summary>
        /// Matches the working order's frequency band ID against the sub-band list returned by the
        /// device. A non-empty description wins. Otherwise a non-empty error goes to
        /// BandErrorMessage and BandDescription keeps its value. Exceptions, including a missing
        /// response, are logged.
        /// </summary>
        private void FreqIdSubBandDataCallBack(AsyncResponceEventArgs<IUIResponse> ev)
        {
            try
            {
                IUserDataLayer dataLayer = IoC.Get<IDataAccess>().DataLayer;
                List<IBand> sbList = ev.Responce.DataObject as List<IBand>;
                string errorMsg;
                string descr = dataLayer.MatchFreqIdToBandDescription(_sharedData.CurrentOrder.FreqBandID,
                    sbList, out errorMsg);
                if (!string.IsNullOrEmpty(descr))
                {
                    BandDescription = descr;
                }
                else
                {
                    if (!string.IsNullOrEmpty(errorMsg))
                    {
                        BandErrorMessage = errorMsg;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }
        #region IDataErrorInfo Members
        /// <summary>
        /// Shared by the Continue check and the IDataErrorInfo indexer; it returns true when
        /// errorMsg ends non-empty. An unknown column name gives no error.
        /// </summary>
        private bool IsErrorOnPage(string columnName, out string errorMsg)
        {
            errorMsg = string.Empty;
            switch (columnName)
            {
                case "BandDescription":
                    if (string.IsNullOrEmpty(BandDescription))
                    {
                        errorMsg = "Change band required";
                        // Also copied to BandErrorMessage, so the band error shows even outside
                        // the indexer.
                        BandErrorMessage = errorMsg;
                    }
                    break;

                case "SectorId":
                    {
                        // The sector-specific check runs only after the general text-box check
                        // passes. Its flag is true only when the ID was edited and Unicode is off.
                        if (UiHelper.TxtBoxValidation(SectorId, ref errorMsg))
                        {
                            UiHelper.InputSectorIdValidation(SectorId, MIN_LENGTH,
                                IsSectorIdChanged && !IoC.Get<IRuntimeSettings>().IsUnicodeEnabled, ref errorMsg);
                        }

                    }
                    break;
            }

            return !string.IsNullOrEmpty(errorMsg);
        }
        /// <summary>
        /// The object-level error is always empty; errors are reported per property.
        /// </summary>
        public string Error
        {
            get { return string.Empty; }
        }

        public string this[string columnName]
        {
            get
            {
                // Until Continue enables validation, every field reports no error and ErrorMessage
                // is cleared.
                if (!ValidationEnabled)
                {
                    ErrorMessage = string.Empty;
                    return string.Empty;
                }

                string errorMsg;
                IsErrorOnPage(columnName, out errorMsg);
                // Each query overwrites ErrorMessage, so it holds the result for the last column
                // queried.
                ErrorMessage = errorMsg;
                return errorMsg;
            }
        }
        #endregion // IDataErrorInfo Members
        #endregion // Private methods
    }
}
