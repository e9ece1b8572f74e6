/*
 * Runs the device Operations page: factory-default restore, device type switching, single/multi
 * HSU mode switching, the site-survey (FTA) flag, bulk configuration and launching an external
 * spectrum-scan program. Each device operation follows the same pattern: write attributes on
 * m_device, then call SetDataRequest with an interrupt and a callback, calling CustomAction(true)
 * first and CustomAction(false) on failure or after the reset. The point-to-point restore, the
 * type-state change and the HSU switch subscribe CounterChange to GlobalData.PropertyChanged, so a
 * later ChangesCounter update triggers a delayed full site reset. The FTA flag is the only value
 * that can make the page dirty, and it is compared against _initialValues supplied through
 * InitialValues.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq.Expressions;
using System.Text;
using System.Windows;
using System.Windows.Input;

using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Core;
using LogoFX.Data;
using LogoFX.Infra;
using LogoFX.ViewModels;

using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using BraveRo;
using BraveRo.Dialogs.ViewModels;
using PelveTro.Dialogs.ViewModels.LicenseActivation;
using PelveTro.Dialogs.ViewModels.BulkConfig;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Page view model bound to one device (m_device from the base class); most members read that
    /// device's Support and GlobalData.
    /// </summary>
    internal class OperationsViewModel : PageViewModel
    {
        /// <summary>
        /// The executable is looked up in this file name under the Data folder below the
        /// application base directory, which is also its working directory.
        /// </summary>
        private const string SPECTRUM_EXECUTABLE_FILE_NAME = "OptimizedChannelSelection.exe";
        private const string SPECTRUM_EXECUTABLE_FILE_DIRECTORY = "Data";
        /// <summary>
        /// Input file name, looked up in the folder held in Settings.SpectrumScanInputFolderPath
        /// and chosen through BrowseInputFolderDialog.
        /// </summary>
        private const string SPECTRUM_INPUTJSON_FILE_NAME = "input.json";

        #region private Members

        /// <summary>
        /// Current UI value of the FTA flag; the page is dirty while it differs from
        /// _initialValues.IsSiteSurveyActive.
        /// </summary>
        private bool _isFtaEnabled;
        /// <summary>
        /// Timeout returns this wait for RestoreOption 1 and for any unknown option.
        /// </summary>
        private const int RESTORE_TO_DEFAULTS_TIMEOUT = 5000; // 5 sec
        /// <summary>
        /// Timeout returns this longer wait only for RestoreOption 2.
        /// </summary>
        private const int RESTORE_TO_DEFAULTS_WITH_IP_TIMEOUT = 20000; // 20 sec
        /// <summary>
        /// Values written to MibAttributes.SiteSurveyMode: enabled maps to 2, disabled to 1.
        /// </summary>
        private const int FTA_ENABLED = 2;
        private const int FTA_DISABLED = 1;
        /// <summary>
        /// Baseline of the stored device values, assigned only by the InitialValues setter;
        /// IsPageDirty, InitPageFields and UpdateInitialValues dereference it, so it must be set
        /// before they run.
        /// </summary>
        private IGlobalData _initialValues;
        private bool _isFtaSupported;

        #endregion

        #region private Implementation
        /// <summary>
        /// Shows the restore dialog modally and then sends the BackToFactory attribute with the
        /// chosen option. The reset that follows is started differently on the two branches: on
        /// point-to-point devices CounterChange starts it, and on other devices a successful
        /// response starts WaitAndResetDevice.
        /// </summary>
        private void BackToFactoryDefaults()
        {
            ErrorLogger.addToLog("Returning to factory settings", string.Empty, LogLevel.Info);

            try
            {
                var restoreDefaultsViewModel = new RestoreToDefaultsViewModel(m_device);
                IoC.Get<IWindowManager>().ShowDialog(restoreDefaultsViewModel);

                // An aborted dialog returns before anything is sent to the device or logged as an
                // operation.
                if (restoreDefaultsViewModel.IsAborted)
                {
                    return;
                }

                // Stored so that Timeout can choose the wait used later by WaitAndResetDevice.
                RestoreOption = restoreDefaultsViewModel.RestoreOption;
                BLMethods.SendReportSwOperationToDevice(m_device, "Restore Default");
                // Fetched once and shared by the callbacks below; each callback checks it for null
                // before use.
                var trapCatcher = IoC.Get<IDataAccess>().MpTrapCatcherManager;

                CustomAction(true);

                if (m_device.Support.PointToPointSupported)
                {
                    // Subscribed before the request is sent, so a ChangesCounter update caused by
                    // this restore reaches CounterChange, which then sends the reset.
                    m_device.GlobalData.PropertyChanged += CounterChange;
                    m_device.SetAttributeData(MibAttributes.BackToFactory, restoreDefaultsViewModel.RestoreOption, 0);

                    if (m_device.Support.IPv6Supported)
                    {
                        // Changing addresses mode to stay in ipv6
                        m_device.SetAttributeData(MibAttributes.OduSetMode, 5, 0);
                    }

                    // Only failures are handled here; on success the point-to-point reset is left
                    // to CounterChange.
                    m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_ALL_IND_REG_vieModelDataInterrupt, response =>
                    {
                        if (response == null || response.Error != null)
                        {
                            ErrorLogger.addToLog("Error occurred in returning to factory settings.", string.Empty, LogLevel.Error);
                            CustomAction(false);
                            // Unsubscribing on failure prevents a later, unrelated ChangesCounter
                            // update from resetting the device.
                            m_device.GlobalData.PropertyChanged -= CounterChange;
                            ErrorLogger.addToLog(GlobalResource.SetCouldNotBePerformedMsg, String.Empty, LogLevel.ErrorPopup);

                            // On IPv6 devices the OduSetMode value written above (5) is replaced
                            // with 1 and sent in its own request.
                            if (m_device.Support.IPv6Supported)
                            {
                                m_device.SetAttributeData(MibAttributes.OduSetMode, 1, 0);
                                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_NO_IND_REG_vieModelDataInterrupt);
                            }

                            if (trapCatcher != null)
                            {
                                // Adds an internal log entry to the trap list stating that the
                                // factory-default wait did not finish.
                                trapCatcher.AddInternalTrapToList(GlobalConsts.WmuxBTF + GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED, GlobalConsts.eTrapType.WmuxLogMsg);
                            }
                        }
                    });
                }
                else
                {
                    // Without point-to-point support no counter is watched; the reset is timed
                    // from the response instead.
                    m_device.SetAttributeData(MibAttributes.BackToFactory, restoreDefaultsViewModel.RestoreOption, 0);
                    m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_ALL_IND_REG_vieModelDataInterrupt, response =>
                    {
                        if (response == null || response.Error != null)
                        {
                            ErrorLogger.addToLog("Error occurred in returning to factory settings.", String.Empty, LogLevel.Error);
                            CustomAction(false);

                            if (trapCatcher != null)
                            {
                                trapCatcher.AddInternalTrapToList(GlobalConsts.WmuxBTF + GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED, GlobalConsts.eTrapType.WmuxLogMsg);
                            }
                        }
                        else
                        {
                            // The device accepted the restore, so a full site reset is scheduled
                            // after Timeout milliseconds.
                            WaitAndResetDevice();
                        }
                    });

                    CustomAction(true);
                }
            }
            catch (Exception ex)
            {
                // Any exception thrown while setting up the restore is logged and not rethrown.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Milliseconds to wait between a successful restore response and the reset, for example
        /// RestoreOption 2 gives 20000 and RestoreOption 1 or 0 gives 5000.
        /// </summary>
        public int Timeout
        {
            get
            {
                switch (RestoreOption)
                {
                    case 1: return RESTORE_TO_DEFAULTS_TIMEOUT;
                    case 2: return RESTORE_TO_DEFAULTS_WITH_IP_TIMEOUT;
                    default: return RESTORE_TO_DEFAULTS_TIMEOUT;
                }
            }
        }

        /// <summary>
        /// Starts a System.Timers.Timer whose Elapsed handler runs once on a thread-pool thread. It
        /// stops the factory configuration monitor, sends a full site reset answered by
        /// ResetCallback, logs two trap messages and then clears m_device.
        /// </summary>
        private void WaitAndResetDevice()
        {
            // configuring timer
            var m_timer = new System.Timers.Timer(Timeout);
            m_timer.Elapsed += (o, e) =>
            {
                // Stopping and closing inside the handler makes the timer fire only once.
                m_timer.Stop();
                m_timer.Close();
                m_device.StopConfigMonitor(BLConsts.eConfigPages.BLeConfigPageFactory);
                m_device.SetAttributeData(MibAttributes.Reset, (int)GlobalConsts.ResetType.SiteFullReset, 0);
                // ResetCallback calls CustomAction(false), which ends the action started in
                // BackToFactoryDefaults.
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_RESET_REQUEST_interrupt, ResetCallback);
                // Failures while writing the log traps are swallowed, so they cannot surface from
                // the timer thread.
                try
                {
                    var trapCatcher = IoC.Get<IDataAccess>().MpTrapCatcherManager;
                    if (trapCatcher == null)
                    {
                        return;
                    }

                    trapCatcher.AddInternalTrapToList(@"Set to Factory Defaults performed successfully for "
                                                      + m_device.Name,GlobalConsts.eTrapType.WmuxLogMsg);
                    trapCatcher.AddInternalTrapToList(
                        m_device.Name + " " + GlobalResource.frmMDIMsg_SiteWillbeReset, GlobalConsts.eTrapType.WmuxLogMsg);
                }
                catch (Exception)
                {
                    
                }

                // Once m_device is null, CounterChange returns at its null check.
                m_device = null;
                
            };
            m_timer.Start();
        }

        /// <summary>
        /// Completion handler for every reset request sent from this class; it logs a failed or
        /// null response, and in either case calls CustomAction(false).
        /// </summary>
        private void ResetCallback(AsyncResponceEventArgs<IUIResponse> resetResponse)
        {
            if (resetResponse == null || resetResponse.Error != null)
            {
                ErrorLogger.addToLog("Reset request failed.", string.Empty, LogLevel.Error);
            }

            CustomAction(false);
        }
        
        /// <summary>
        /// Asks for confirmation and then writes DeviceTypeState with the new value. It sends a
        /// reconfiguration request whose success path is handled by CounterChange, which resets the
        /// device. Only a Cancel result stops the change, and any other dialog result proceeds.
        /// </summary>
        private void ChangeDeviceTypeState(DeviceTypeState newState)
        {
            if (MessageBoxViewModel.Show(GlobalResource.AboutToChangePtpOduMode, GlobalResource.ChangeOduMode, MessageBoxButton.OKCancel, MessageBoxImage.Exclamation) == MessageBoxResult.Cancel)
            {
                return;
            }

            ErrorLogger.addToLog(String.Format("Changing device type state to: {0}", newState), String.Empty, LogLevel.Info);
            CustomAction(true);
            m_device.SetAttributeData(MibAttributes.DeviceTypeState, (int)newState, 0);

            if (m_device.Support.IPv6Supported)
            {
                // Same IPv6 address-mode write as in the restore flow; it is undone in the failure
                // callback.
                m_device.SetAttributeData(MibAttributes.OduSetMode, 5, 0);
            }

            // Subscribed after the attribute writes but before the request, so the counter update
            // that follows the reconfiguration is observed.
            m_device.GlobalData.PropertyChanged += CounterChange;

            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_WMUX_RECONFIGURATION_REQUEST_interrupt, delegate(AsyncResponceEventArgs<IUIResponse> e)
            {
                // On failure the subscription is removed and the error is shown, and on IPv6
                // devices OduSetMode is set back to 1.
                if (e == null || e.Error != null)
                {
                    CustomAction(false);
                    m_device.GlobalData.PropertyChanged -= CounterChange;
                    ErrorLogger.addToLog("ERROR::ChangeDeviceTypeState - Callback received with an error", String.Empty, LogLevel.Error);
                    MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg.ToString(), GlobalResource.ChangeOduMode, MessageBoxButton.OK, MessageBoxImage.Hand);
                    
                    if (m_device.Support.IPv6Supported)
                    {
                        m_device.SetAttributeData(MibAttributes.OduSetMode, 1, 0);
                        m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_NO_IND_REG_vieModelDataInterrupt);
                    }
                }
            });
        }

        /// <summary>
        /// Static form of the reset sequence that takes the device as an argument; CounterChange
        /// uses it, passing the device current at the time the timer fires.
        /// </summary>
        private static void ResetDevice(IDevice device, ResultCallback<IUIResponse> resetCallback)
        {
            device.SetAttributeData(MibAttributes.Reset, (int)GlobalConsts.ResetType.SiteFullReset, 0);
            device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_RESET_REQUEST_interrupt, resetCallback);
        }

        /// <summary>
        /// Wraps one argument in double quotes following the Windows command-line parsing
        /// convention. Backslashes stay literal unless they precede a quote: before an embedded
        /// quote each one is doubled and one more is added, and before the closing quote they are
        /// doubled. For example, a\"b becomes "a\\\"b" and C:\dir\ becomes "C:\dir\\". Null or
        /// empty input yields "" so the argument still takes its place.
        /// </summary>
        private static string QuoteArgument(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return "\"\"";
            }

            var builder = new StringBuilder("\"");
            int backslashes = 0;
            foreach (char ch in value)
            {
                if (ch == '\\')
                {
                    // Backslashes are only counted here, because how many to write depends on the
                    // next character.
                    backslashes++;
                    continue;
                }

                if (ch == '"')
                {
                    builder.Append('\\', backslashes * 2 + 1);
                }
                else
                {
                    builder.Append('\\', backslashes);
                }

                backslashes = 0;
                builder.Append(ch);
            }

            // Trailing backslashes are doubled so the closing quote is not read as escaped.
            builder.Append('\\', backslashes * 2);
            builder.Append('"');
            return builder.ToString();
        }

        #endregion

        /// <summary>
        /// Handler on GlobalData.PropertyChanged that reacts only to ChangesCounter. It
        /// unsubscribes at once, so each subscription produces at most one reset, then waits 10000
        /// ms and sends a full site reset answered by ResetCallback.
        /// </summary>
        private void CounterChange(Object s, PropertyChangedEventArgs e)
        {
            // Returns when m_device has already been cleared, for example by WaitAndResetDevice,
            // or when no event arguments are given.
            if (m_device == null || e == null)
            {
                return;
            }

            if (e.PropertyName.Equals("ChangesCounter"))
            {
                ErrorLogger.addToLog("Changes counter event caught. Sending reset.", string.Empty, LogLevel.Debug);
                m_device.GlobalData.PropertyChanged -= CounterChange;
                // The 10-second delay is fixed, independent of Timeout and RestoreOption.
                var timer = new System.Timers.Timer(10000);
                timer.Elapsed += (sender, args) =>
                                    {
                                        timer.Stop();
                                        timer.Close();
                                        ResetDevice(m_device, ResetCallback);
                                        ErrorLogger.addToLog("Reset sent.", string.Empty, LogLevel.Debug);
                                    };

                timer.Start();
            }
        }

        #region IPageViewModel Members

        /// <summary>
        /// Only the FTA flag counts; all other operations on this page are sent immediately and
        /// never mark it dirty.
        /// </summary>
        internal override bool IsPageDirty
        {
            get { return _isFtaEnabled != _initialValues.IsSiteSurveyActive; }
        }

        /// <summary>
        /// Confirms the switch with a title and message that match the target mode. It then writes
        /// SingleHsuMode and sends MP_SINGLE_HSU_MODE_SET, and CounterChange is subscribed to send
        /// the reset once the counter changes. Cancel stops the switch before anything is sent.
        /// </summary>
        private void SwitchSingleHsuMode(SingleHsuMode mode)
        {
            string title = mode == SingleHsuMode.Single ?
                GlobalResource.SwitchToSingleHsuMode : GlobalResource.SwitchToMultipleHsuMode;

            if (MessageBoxViewModel.Show(mode == SingleHsuMode.Single ?
                GlobalResource.AboutToSwitchToSingleHsuMode : GlobalResource.AboutToSwitchToMultipleHsuMode,
                title, MessageBoxButton.OKCancel, MessageBoxImage.Exclamation) == MessageBoxResult.Cancel)
            {
                return;
            }

            ErrorLogger.addToLog(title, String.Empty, LogLevel.Info);
            CustomAction(true);
            m_device.SetAttributeData(MibAttributes.SingleHsuMode, (int)mode, 0);
            m_device.GlobalData.PropertyChanged += CounterChange;
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_SINGLE_HSU_MODE_SET, delegate(AsyncResponceEventArgs<IUIResponse> e)
            {
                if (e == null || e.Error != null)
                {
                    CustomAction(false);
                    m_device.GlobalData.PropertyChanged -= CounterChange;
                    ErrorLogger.addToLog("ERROR::Switching Single HSU mode - Callback received with an error", String.Empty, LogLevel.Error);
                    MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg.ToString(), title, MessageBoxButton.OK, MessageBoxImage.Hand);
                }
            });
        }

        /// <summary>
        /// Returns without calling the callback when the page is clean. Otherwise it queues the
        /// changed attributes and sends them in one request, updates the baseline only on success
        /// so the page becomes clean, and passes the response to the callback in every case.
        /// </summary>
        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            if (!IsPageDirty)
            {
                return;
            }

            AddDirtyValuestToSetList();
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_NO_IND_REG_vieModelDataInterrupt, response =>
            {
                if (response != null && response.Error == null)
                {
                    UpdateInitialValues();
                }
                callback(response);
            });
        }

        #endregion

        /// <summary>
        /// Copies the baseline into the bindable properties, raising their change notifications.
        /// </summary>
        protected override void InitPageFields()
        {
            IsFtaSupported = _initialValues.IsSiteSurveySupported;
            IsFtaEnabled = _initialValues.IsSiteSurveyActive;
        }

        /// <summary>
        /// Queues SiteSurveyMode only when the flag differs from the baseline, for example a true
        /// flag over a false baseline writes 2.
        /// </summary>
        protected override void AddDirtyValuestToSetList()
        {
            if (IsFtaEnabled != _initialValues.IsSiteSurveyActive)
            {
                m_device.SetAttributeData(
                    MibAttributes.SiteSurveyMode,
                    IsFtaEnabled ? FTA_ENABLED : FTA_DISABLED,
                    0);
            }
        }

        #region IPageViewModel Members

        /// <summary>
        /// Called after a successful write so that IsPageDirty becomes false.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            _initialValues.IsSiteSurveyActive = IsFtaEnabled;
        }

        /// <summary>
        /// Accepts only the Operations page entry. A missing key, or a value that is not
        /// IGlobalData, leaves the current baseline and fields unchanged; otherwise the baseline is
        /// replaced and the page fields are refreshed from it.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                if (!value.ContainsKey(BLConsts.eConfigPages.BLeConfigPageOperations))
                {
                    return;
                }

                var operationsGlobalData = value[BLConsts.eConfigPages.BLeConfigPageOperations] as IGlobalData;

                if (operationsGlobalData == null)
                {
                    return;
                }

                _initialValues = operationsGlobalData;
                InitPageFields();
            }
        }

        #endregion

        /// <summary>
        /// Validation is switched off for this page, and the license activation view model is
        /// created for the same device.
        /// </summary>
        public OperationsViewModel(IDevice device)
            : base(device)
        {
            ValidationEnabled = false;
            Name = "Operations";
            LicenseActivation = new LicenseActivationViewModel(device);
            SwitchingSingleHsuModeText = String.Empty;
        }

        public bool IsBusy { get; set; }

        public int RestoreOption { get; set; }

        public Action SendCloseOrder { get; set; }

        public bool IsLocal
        {
            // True for devices that are IBts or ICpeDirect.
            get { return m_device is IBts || m_device is ICpeDirect; }
        }

        public bool IsPtpSupported
        {
            get
            {
                // True only when the device supports point-to-point, is not in Single HSU mode,
                // and its type state is CPESource or CPETarget.
                return (m_device.Support.PointToPointSupported
                    && m_device.GlobalData.SingleHsuMode != SingleHsuMode.Single
                    && (m_device.GlobalData.CurrentTypeState == DeviceTypeState.CPESource
                        || m_device.GlobalData.CurrentTypeState == DeviceTypeState.CPETarget));
            }
        }

        public bool IsCorrectOem
        {
            get
            {
                // Exact, case-sensitive comparison of the runtime ManagerName against two fixed
                // names.
                return ((IoC.Get<IRuntimeSettings>().ManagerName.Equals("RENRELOR Manager") ||
                         (IoC.Get<IRuntimeSettings>().ManagerName.Equals("NOKIA Craft Terminal"))));
            }
        }

        public bool IsSingleHsuSupported
        {
            get
            {
                // The && chain means the ISupportBts cast is evaluated only for IBts devices.
                return (m_device is IBts
                        && ((ISupportBts)m_device.Support).SingleHsuModeSupported
                        && m_device.GlobalData.SingleHsuMode != SingleHsuMode.NotSupported);
            }
        }
        
        /// <summary>
        /// Getter with a side effect, used as the CanExecute test of SwitchToSingleHsuModeCommand.
        /// It returns false without touching the text unless the device is an IBtsSector in Multi
        /// mode. Otherwise it asks the data layer's Sector whether the switch is allowed and stores
        /// the message it returns in SwitchingSingleHsuModeText.
        /// </summary>
        public bool IsSingleHsuModeEnabled
        {
            get
            {
                if (!(m_device is IBtsSector) || m_device.GlobalData.SingleHsuMode != SingleHsuMode.Multi)
                {
                    return false;
                }

                string str = null;
                // When Sector is null the result is false and str stays null, so the text is
                // cleared.
                var isSingleHsuEnabled = IoC.Get<IDataAccess>().Sector != null && IoC.Get<IDataAccess>().Sector.IsSingleHsuEnabled(out str);
                SwitchingSingleHsuModeText = str;
                this.NotifyOfPropertyChange(() => SwitchingSingleHsuModeText);

                return isSingleHsuEnabled;
            }
        }

        /// <summary>
        /// Mirror of IsSingleHsuModeEnabled for IBtsPtp devices in Single mode, asking PtpDataLayer
        /// instead of Sector and writing the same text property.
        /// </summary>
        public bool IsMultiHsuModeEnabled
        {
            get
            {
                if (!(m_device is IBtsPtp) || m_device.GlobalData.SingleHsuMode != SingleHsuMode.Single)
                {
                    return false;
                }

                string str = null;
                var isMultiHsuEnabled = IoC.Get<IDataAccess>().PtpDataLayer != null && IoC.Get<IDataAccess>().PtpDataLayer.IsMultiHsuEnabled(out str);
                SwitchingSingleHsuModeText = str;
                this.NotifyOfPropertyChange(() => SwitchingSingleHsuModeText);

                return isMultiHsuEnabled;
            }
        }
        public bool IsFtaEnabled
        {
            get { return _isFtaEnabled; }
            set
            {
                _isFtaEnabled = value;
                this.NotifyOfPropertyChange(() => IsFtaEnabled);
            }
        }

        public bool IsFtaSupported
        {
            get { return _isFtaSupported; }
            private set
            {
                _isFtaSupported = value;
                this.NotifyOfPropertyChange(() => IsFtaSupported);
            }
        }

        public string SwitchingSingleHsuModeText { get; private set; }
        public ObjectViewModel LicenseActivation { get; set; }
        /// <summary>
        /// True when the device uses the nullLoginCommunity community type.
        /// </summary>
        public bool IsLocalDevice
        {
            get { return m_device.Community == GlobalConsts.eCommunityType.nullLoginCommunity; }
        }

        public bool IsInstaller { get; set; }

        /// <summary>
        /// True only for an IBtsSector whose support reports AccurateSpectrumAnalyzer and whose
        /// antenna FrequencyBandId text starts with one of three fixed prefixes.
        /// </summary>
        public bool SpectrumScanSupported
        {
            get
            {
                if ((Device is IBtsSector) && ((ISupportBts)Device.Support).AccurateSpectrumAnalyzer)
                {
                    if (((IHaveAntenna)(Device as IBtsSector)).Antenna.FrequencyBandId.ToString().StartsWith("5804")
                        || ((IHaveAntenna)(Device as IBtsSector)).Antenna.FrequencyBandId.ToString().StartsWith("5104")
                        || ((IHaveAntenna)(Device as IBtsSector)).Antenna.FrequencyBandId.ToString().StartsWith("5121"))
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        public bool SpectrumScanEnabled
        {
            get
            {
                // The cast to IBtsSector is reached only after SpectrumScanSupported has confirmed
                // the device is one, and the scan is also blocked while the status is
                // SectorOobeSended.
                if ((SpectrumScanSupported) && (((ILocalDevice)(Device as IBtsSector)).Status != BLConsts.eBtsStates.SectorOobeSended))
                {
                    return true;
                }
                return false;
            }
        }

        #region Commands

        #region Back to Factory Defaults command

        public ICommand BackToFactoryDefaultsCommand
        {
            get
            {
                // A new command is built on each property read and can always execute.
                return ActionCommand<object>.When(a => true).Do(a =>
                {
                     BackToFactoryDefaults();
                });
            }
        }

        #endregion

        #region Mode change command

        /// <summary>
        ///   The command for mode changing to bts
        /// </summary>
        public ICommand ChangeToBsCommand
        {
            get
            {
                // Executable only while the device is CPETarget; it switches the device to
                // CPESource.
                return ActionCommand<object>.When(a => m_device != null && m_device.GlobalData.CurrentTypeState == DeviceTypeState.CPETarget).Do(a =>
                {
                    ChangeDeviceTypeState(DeviceTypeState.CPESource);
                });
            }
        }

        /// <summary>
        ///   The command for mode changing to su
        /// </summary>
        public ICommand ChangeToSuCommand
        {
            get
            {
                // Executable only while the device is CPESource; it switches the device to
                // CPETarget.
                return ActionCommand<object>.When(a => m_device != null && m_device.GlobalData.CurrentTypeState == DeviceTypeState.CPESource).Do(a =>
                {
                    ChangeDeviceTypeState(DeviceTypeState.CPETarget);
                });
            }
        }

        #endregion

        #region Single HSU Mode Switching Commands

        public ICommand SwitchToSingleHsuModeCommand
        {
            get
            {
                // CanExecute reevaluates IsSingleHsuModeEnabled, which also refreshes
                // SwitchingSingleHsuModeText.
                return ActionCommand<object>.When(a => IsSingleHsuModeEnabled).Do(a =>
                {
                    SwitchSingleHsuMode(SingleHsuMode.Single);
                });
            }
        }

        public ICommand SwitchToMultiHsuModeCommand
        {
            get
            {
                return ActionCommand<object>.When(a => IsMultiHsuModeEnabled).Do(a =>
                {
                    SwitchSingleHsuMode(SingleHsuMode.Multi);
                });
            }
        }

        #endregion

        #region Bulk Config Tool
        public ICommand BulkConfigCommand
        {
            get
            {
                return ActionCommand.Do(ShowBulkConfigurationDialog);
            }
        }
        private void ShowBulkConfigurationDialog()
        {
            IoC.Get<IWindowManager>().ShowDialog(new BulkConfigurationViewModel(m_device));
        }
        #endregion

        #region Interference Scan Command

        public ICommand SpectrumScanCommand
        {
            get
            {
                return ActionCommand.Do(StartSpectrumScan);
            }
        }
        
        /// <summary>
        /// Checks that the executable and the input.json file exist, showing a message and
        /// returning if either is missing. It then starts the program hidden, passing the device
        /// IP, the input path, the SNMP version and two credential arguments. The process is not
        /// awaited and its exit code is not read.
        /// </summary>
        private void StartSpectrumScan()
        {
            /// Validate the executable file path.
            String executablePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
                                                    SPECTRUM_EXECUTABLE_FILE_DIRECTORY, SPECTRUM_EXECUTABLE_FILE_NAME);
            if (!File.Exists(executablePath))
            {
                ErrorLogger.addToLog("file " + executablePath + " not found.", string.Empty);
                MessageBoxViewModel.Show(String.Format("Executable file {0} can not be found", executablePath), this.Name, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            /// Validate the input json file path.
            string jsonFilePath = System.IO.Path.Combine(Settings.SpectrumScanInputFolderPath, SPECTRUM_INPUTJSON_FILE_NAME);
            if (!System.IO.File.Exists(jsonFilePath))
            {
                ErrorLogger.addToLog("file " + jsonFilePath + " not found.", string.Empty);
                MessageBoxViewModel.Show(String.Format("Input file {0} can not be found", jsonFilePath), this.Name, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }
            /// Launch the new process.
            try
            {
                // SNMP version
                var snmpVersion = m_settings.SnmpWorkingMode == GlobalConsts.SnmpMode.v3 ? 3 : 1;
                // With v3, p1 and p2 are the SNMP user name and password; otherwise they are the
                // read-only and read-write communities.
                var par1 = snmpVersion == 3 ? m_settings.SnmpUserName : m_settings.ReadOnlyCommunity;
                var par2 = snmpVersion == 3 ? m_settings.SnmpPassword : m_settings.ReadWriteCommunity;

                /// Run the process.
                Process process = new Process();
                process.StartInfo.UseShellExecute = false;
                process.StartInfo.FileName = executablePath;
                process.StartInfo.WorkingDirectory = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SPECTRUM_EXECUTABLE_FILE_DIRECTORY);
                // The JSON path is wrapped in plain quotes, while the credentials go through
                // QuoteArgument so that embedded quotes and backslashes survive parsing.
                process.StartInfo.Arguments = string.Format("--ip {0} --input {1} --version {2} --p1 {3} --p2 {4}",
                                               IoC.Get<IRuntimeSettings>().IpAddress, "\"" + jsonFilePath + "\"", snmpVersion, QuoteArgument(par1), QuoteArgument(par2));
                process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                process.StartInfo.CreateNoWindow = true;
                process.Start();
            }
            catch (Exception ex)
            {
                // Start failures, such as a file that cannot be executed, are logged and not
                // rethrown.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion /Interference Scan Command

        #region Input Folder for spectru-scan Command

        public ICommand InputFolderCommand
        {
            get
            {
                return ActionCommand.Do(BrowseInputFolderDialog);
            }
        }

        /// <summary>
        /// Opens a folder picker preselected with the current input folder; only OK stores the
        /// selection, which StartSpectrumScan then uses to find input.json.
        /// </summary>
        private void BrowseInputFolderDialog()
        {
            var folderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog
            {
                Description = GlobalResource.OperationsViewModel_BrowseInputFolderDialog_Spectrum_Scan_Input_File_Folder,
                RootFolder = Environment.SpecialFolder.MyComputer,
                ShowNewFolderButton = true,
                SelectedPath = Settings.SpectrumScanInputFolderPath
            };

            if (folderBrowserDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                Settings.SpectrumScanInputFolderPath = folderBrowserDialog.SelectedPath;
        }

        #endregion /Input Folder for spectru-scan Command

        #endregion
    }
}
