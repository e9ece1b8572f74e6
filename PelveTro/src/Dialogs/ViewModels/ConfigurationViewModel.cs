/*
 * Runs a device configuration dialog as a Caliburn conductor over a collection of page view
 * models. When the view loads, it requests the device's configuration, or, for an unreachable
 * device, initializes the pages with null data, and hands the result to every page. Apply
 * validates the pages and gathers mitigation alerts through the shared alerts manager. It then
 * writes dirty pages one at a time from a queue, each next page started from the previous page's
 * completion callback, and after the last page it may reset, resync or log off. Backup and restore
 * are gated on device uptime and a ten-second spacing, then run through a helper's events or a
 * restore window. IsBusy, IsBackupRunning and IsRestoreRunning are the shared state that CanClose
 * consults.
 */
using static WmuxCommonCS.GlobalConsts;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Windows;
using System.Windows.Input;
using System.Windows.Shell;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.Infra;
using LogoFX.Core;
using LogoFX.Caliburn.Micro;
using Telerik.Windows.Controls;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using BraveRo;
using BraveRo.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;
using BraveRo.Helpers;
using WmuxDALIntefaces.SwuAPI;
using WmuxDALIntefaces.Interfaces;
using System.Threading;


namespace PelveTro.Dialogs.ViewModels
{
    internal partial class ConfigurationViewModel : Conductor<IScreen>.Collection.OneActive,IDisposable
    {
        /// <summary>
        /// The setter returns early on an unchanged value, so no notification fires. Apply's OK
        /// path depends on this: it closes the dialog only on a real change of IsBusy to false.
        /// </summary>
        public bool IsBusy
        {
            get
            {
                return m_isBusy;
            }
            set
            {
                if (m_isBusy == value)
                {
                    return;
                }
                m_isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// Returns the live collection, not a copy, so RemovePage and other changes reach bindings
        /// through ObservableCollection notifications.
        /// </summary>
        public ObservableCollection<PageViewModel> PageItems
        {
            get { return m_activationScreens; }
        }
        
         // Used to show status and progress information. Only for display purpose.
        public String IsBusyText
        {
            get
            {
                return m_isBusyText;
            }
            set
            {
                m_isBusyText = value;
                NotifyOfPropertyChange(() => IsBusyText);
            }
        }
        /// <summary>
        /// Set to true when the view loads and never cleared in this class. It is the only enable
        /// condition of RefreshCommand.
        /// </summary>
        public bool IsDataChanged { get; set; }

        /// <summary>
        /// Backup and restore are enabled unless IsDeviceInNewerVersion is true, that is, unless
        /// the device is null or carries the InsufVersion flag.
        /// </summary>
        public virtual bool IsBackupEnabled
        {
            get
            {
                return !IsDeviceInNewerVersion;
            }
        }
        public virtual bool IsRestoreEnabled
        {
            get
            {
                return !IsDeviceInNewerVersion;
            }
        }

        /// <summary>
        /// Reports false until the first data arrives and during any busy operation, which keeps
        /// ApplyCommand disabled while loading and while pages are being written. Otherwise it is
        /// true as soon as any one page is dirty.
        /// </summary>
        public bool IsPagesDirty
        {
            get
            {
                if (!IsDataReceaved)
                {
                    return false;
                }
                if (IsBusy)
                {
                    return false;
                }

                return m_activationScreens.Any(page => page.IsPageDirty);                              
            }
        }

        /// <summary>
        /// Unlike IsPagesDirty, this is not gated by IsBusy, only by whether data has been
        /// received.
        /// </summary>
        public bool IsErrorOnPages
        {
            get
            {
                if (!IsDataReceaved)
                {
                    return false;
                }

                return m_activationScreens.Any(page => page.IsErrorOnPage);                            
            }
        }

        /// <summary>
        /// Asks the read-only converter, with "Buzzer" as parameter, about the device's current
        /// read-only state, then casts the result to bool and negates it. Every buzzer command is
        /// enabled only when the converter returns false; a null device disables them all.
        /// </summary>
        public bool IsSetBuzzerEnabled
        {
            get
            {
                if (m_device == null)
                    return false;

                return !(bool)SetModeConverter.Convert(m_device.ReadOnlyModeState, null, "Buzzer", null);
            }
        }

        private ReadOnlyModeConverter _setModeConverter;
        /// <summary>
        /// Created on first read and reused for the life of the view model.
        /// </summary>
        public ReadOnlyModeConverter SetModeConverter
        {
            get
            {
                return _setModeConverter ??
                       (_setModeConverter = new ReadOnlyModeConverter());
            }
        }

        /// <summary>
        /// Set true after a successful load or after null initialization for an inaccessible
        /// device. Nothing here resets it to false, so a refresh does not re-disable IsPagesDirty.
        /// </summary>
        public bool IsDataReceaved { get; set; }

        public bool IsBuzzerCfgEnabled { get; set; }
        public virtual bool IsSectorIdCfgEnabled { get; set; }

        /// <summary>
        /// The setter notifies on every assignment, including an unchanged value.
        /// </summary>
        public GlobalConsts.BuzzerMode BuzzerButtonTitle
        {
            get { return m_buzzerButtonTitle; }
            set { m_buzzerButtonTitle = value; NotifyOfPropertyChange(() => BuzzerButtonTitle); }
        }
        /// <summary>
        /// Both flags are checked by CanClose and cleared by FinishBackupRestore and by the
        /// helper's finish handler.
        /// </summary>
        public bool IsBackupRunning { get; set; }
        public bool IsRestoreRunning { get; set; }

        /// <summary>
        /// Set just before asking the administration service to log off, so that CanClose skips its
        /// "in process" question while IsBusy is still true.
        /// </summary>
        private bool IsLoggingOff { get; set; }

        /// <summary>
        /// Static, so every configuration dialog shares one alerts manager. CheckForAlerts adds
        /// alerts to it, reads them back and clears them.
        /// </summary>
        public static IMultipleAlertsManager MultipleAlertsManager
        {
            get
            {
                return _sMultiAlertManager;
            }
        }

        public IDevice Device
        {
            get
            {
                return m_device;
            }
        }

        // actual flag returned
        protected bool IsDeviceInReadOnlyMode
        {
            get
            {
                // True for a missing device or when any one of these six flags is set; other bits
                // in ReadOnlyModeState are ignored. It disables RestoreFullCommand and
                // configuration restore.
                if (Device == null ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.InvalidKey) ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.DiverseIncompatible) ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.LinkBrokenReadOnly) ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.InsufVersion) ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.LocalDisconnected) ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.RemoteDisconnected))
                {
                    return true;
                }
                return false;
            }
        }

        public int SelectedIndex
        {
            get
            {
                return _selectedIndex;
            }
            // Deactivates the page at the old index before storing the new one, then activates the
            // page at the new index. Each step runs only when its index is below Count, but the
            // value is stored and notified regardless. Example: with 2 pages, going from 1 to 3
            // deactivates page 1 and activates nothing.
            set
            {
                if (PageItems != null && PageItems.Count > 0 && PageItems.Count > _selectedIndex)
                    PageItems[_selectedIndex].OnDeactivate(false);

                _selectedIndex = value;

                if (PageItems != null && PageItems.Count > 0 && PageItems.Count > SelectedIndex)
                    PageItems[SelectedIndex].OnActivate();

                NotifyOfPropertyChange(() => SelectedIndex);
            }
        }

        /// <summary>
        /// Builds a new list with new commands on every read: Off, On and Auto always, plus
        /// Advanced Auto only when the device supports Link32. Each command's CanExecute re-reads
        /// IsSetBuzzerEnabled.
        /// </summary>
        public List<BuzzerModeItem> BuzzerModes
        {
            get
            {
                var list = new List<BuzzerModeItem>
                {
                    new BuzzerModeItem(ActionCommand<object>.When(a => IsSetBuzzerEnabled).Do(a => SetBuzzerMode(GlobalConsts.BuzzerMode.disabled)), "Off",new BuzzerOffIcon()),
                    new BuzzerModeItem(ActionCommand<object>.When(a => IsSetBuzzerEnabled).Do(a => SetBuzzerMode(GlobalConsts.BuzzerMode.enabled)), "On",new BuzzerOnIcon()),
                    new BuzzerModeItem(ActionCommand<object>.When(a => IsSetBuzzerEnabled).Do(a => SetBuzzerMode(GlobalConsts.BuzzerMode.auto)), "Auto",new BuzzerIconAuto()),
                };
                if (m_device.Support.Link32Supported)
                {
                    list.Add(new BuzzerModeItem(ActionCommand<object>.When(a => IsSetBuzzerEnabled).Do(a => SetBuzzerMode(GlobalConsts.BuzzerMode.advanced_auto)), "Advanced Auto", new BuzzerIconAdvancedAuto()){ ToolTip = GlobalResource.ToolTipBuzzerModeAdvancedAuto});
                }

                return list;
            }
        }

        /// <summary>
        /// When the device reports software capabilities and lists CF18, the answer is CF18 support
        /// combined with current accessibility. Otherwise it falls back to the device type: any
        /// ICpe that is not a ULC product, whether or not it is accessible.
        /// </summary>
        public virtual bool IsBuzzerSupported
        {
            get
            {
                if (m_device.Support.SwCapabilitySupported
                    && m_device.Support.FeatureExist(SwFeature.CF18))
                {
                    return m_device.Support.FeatureSupported(SwFeature.CF18) && (Device).IsAccessible;
                }

                return m_device is ICpe && !m_device.IsUlcProduct;
            }
        }

        /// <summary>
        /// True only when the buzzer is supported but the device is currently unreachable.
        /// </summary>
        public bool IsBuzzerDisabled
        {
            get { return IsBuzzerSupported && !Device.IsAccessible; }
        }

        protected bool IsDeviceInNewerVersion
        {
            get
            {
                // Only the InsufVersion flag counts here, and a null device is treated the same
                // way.
                if (Device == null ||
                    Device.ReadOnlyModeState.HasFlag(eReadOnlyStates.InsufVersion))
                {
                    return true;
                }
                return false;
            }
        }

        #region Commands

        public ICommand BackupCommand
        {
            get
            {
                // BackupCommand has no CanExecute condition. Each command property creates a new
                // command object on every read.
                return ActionCommand<object>.Do(a => CheckIfPossibleToDoBackupRestoreAndStart("Backup", false));
            }
        }

        public ICommand RestoreFullCommand
        {
            // Full restore passes true as isFullRestore and is disabled whenever
            // IsDeviceInReadOnlyMode is true.
            get { return ActionCommand<object>.When(a => !IsDeviceInReadOnlyMode).Do(a => CheckIfPossibleToDoBackupRestoreAndStart("Restore", true)); }
        }

        public virtual ICommand RestoreConfCommand
        {
            get
            {
                // Configuration-only restore passes false as isFullRestore and is enabled by
                // IsCongRestoreAvailable.
                return ActionCommand.When(IsCongRestoreAvailable).Do(() => CheckIfPossibleToDoBackupRestoreAndStart("Restore", false));
            }
        }
        private bool IsCongRestoreAvailable()
        {
            // Blocked in read-only mode and for ULC products; otherwise available.
            if (IsDeviceInReadOnlyMode)
                return false;
            if (m_device.IsUlcProduct)
                return false;
            return true;
        }

        public ICommand RefreshCommand
        {
            get
            {
                return ActionCommand<object>.When(a => IsDataChanged).Do(a => PerformRefresh());
            }
        }

        public ICommand OkCommand
        {
            // Passing true makes Apply close the dialog once the write sequence ends. If Apply
            // returns false (a page error or a declined alert), the dialog stays open.
            get { return ActionCommand<object>.Do(a => Apply(true)); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }

        public ICommand ApplyCommand
        {
            // Enabled only while IsPagesDirty is true, i.e. data is loaded, nothing is busy and
            // some page is dirty.
            get { return ActionCommand<object>.When(a => IsPagesDirty).Do(a => Apply()); }
        }
        #endregion


        #region CTor
        /// <summary>
        /// Settings and the pages service are resolved through IoC here, so the container must be
        /// configured first. Pages are not created in the constructor; m_activationScreens must
        /// hold them before OnViewLoaded, because every page operation iterates it.
        /// </summary>
        public ConfigurationViewModel(IDevice device)
        {
            m_index = 0;
            m_device = device;
            m_runtimeSettings = IoC.Get<IRuntimeSettings>();
            _configurationPagesService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IConfigurationPagesService>();

            IsBackupRunning = false;
            IsRestoreRunning = false;
            IsLoggingOff = false;
        }
        public IDevice Model
        {
            get { return m_device; }
        }

        #region Close

        public override void CanClose(Action<bool> callback)
        {
            // During a backup or restore the callback is never invoked, so the close does not go
            // ahead.
            if (IsRestoreRunning || IsBackupRunning)
            {
                MessageBoxViewModel.Show("Configuration window cannot be closed during Backup/Restore in process.",
                DisplayName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None);
                return;
            }
            // While busy, and not logging off, the user is asked. Answering No returns without
            // invoking the callback and keeps the window open; Yes falls through to the base
            // check.
            if (IsBusy && !IsLoggingOff)
            {
                var res = MessageBoxViewModel.Show("Configuration window currently in process." + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE,
                DisplayName, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question);
                if (res == System.Windows.MessageBoxResult.No)
                    return;
            }

            base.CanClose(callback);
        }

        /// <summary>
        /// Stops the monitoring started in SendDataRequest's callback, then clears m_device.
        /// Callbacks and timers that fire later see null, which the delayed timer in SetAllPages
        /// checks for.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            if (m_device != null)
                m_device.StopConfigMonitor(BLConsts.eConfigPages.Monitoring);
            base.OnDeactivate(close);
            m_device = null;
        }
        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);

            IsDataChanged = true;

            // An accessible device is queried asynchronously. Otherwise the pages are initialized
            // at once with null data and marked as received, so Apply can still work with page
            // defaults.
            if (m_device.IsAccessible)
            {
                SendDataRequest();
                IsBusy = true;
            }
            else
            {
                IsBusy = true;
                InitializeFields((Dictionary<BLConsts.eConfigPages, IModel>)null);
                IsBusy = false;
                IsDataReceaved = true;
            }

            // Reassigning the stored index runs the setter, which activates the initially selected
            // page.
            SelectedIndex = _selectedIndex;
        }
        protected override void OnActivate()
        {
            // Title is composed from the runtime settings' device title, the word Configuration
            // and the device name.
            DisplayName = m_runtimeSettings.GetDeviceTitle(m_device) + " Configuration " + m_device.Name ?? string.Empty;
            base.OnActivate();
        }
        public static void SetReSync(IDevice device, BLConsts.ResyncType resyncType, ResultCallback<IUIResponse> callback)
        {
            // Mobility writes "-1" to the AirResync attribute and every other resync type writes
            // "0". The AUTO_DEVICE_RESET request then sends it with the caller's callback;
            // SetAllPages passes null.
            string attr_value = resyncType == BLConsts.ResyncType.Mobility ? "-1" : "0";

            device.SetAttributeData(MibAttributes.AirResync, attr_value, 0);
            device.SetDataRequest(BLConsts.eMPBLInterrupts.AUTO_DEVICE_RESET, callback);
        }
        public static void SetReset(IDevice device)
        {
            // Writes the Reset attribute and sends a BASIC_SET request with no callback. Adding
            // the informational trap afterwards may fail; that failure is only logged, and the
            // reset request has already gone out.
            device.SetAttributeData(MibAttributes.Reset, "3", 0);
            device.SetDataRequest(BLConsts.eMPBLInterrupts.BASIC_SET, null);
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(device.Name + " " + GlobalResource.frmMDIMsg_SiteWillbeReset, eTrapType.Info);
            }
            catch (Exception exc)
            { GlobalMethods.Log(exc.Message, false); }
        }
        #endregion Close
        #endregion CTor

        protected int m_index;
        protected bool m_isBusy;
        protected String m_isBusyText;
        protected IDevice m_device;
        /// <summary>
        /// Ordered list of pages. SelectedIndex indexes it, and Apply writes pages in this order.
        /// </summary>
        protected ObservableCollection<PageViewModel> m_activationScreens;
        protected static IMultipleAlertsManager _sMultiAlertManager;


        protected readonly IRuntimeSettings m_runtimeSettings;
        private GlobalConsts.BuzzerMode m_buzzerButtonTitle;

        private int _selectedIndex;
        /// <summary>
        /// Created for each backup. InitBackupRestore subscribes to it and ClearBackupRestoreHelper
        /// unsubscribes and drops it.
        /// </summary>
        private IBackupRestoreHelper _backupRestoreHelper;

        protected IConfigurationPagesService _configurationPagesService;

        /// <summary>
        /// Starts at DateTime.MinValue, so the first backup or restore of an instance never waits
        /// for the ten-second spacing.
        /// </summary>
        private DateTime _lastBackupRestoreTime;
        private const int MINIMAL_SECONDS_BETWEEEN_BACKUPS = 10;
        /// <summary>
        /// Reloaded from SWU settings on each attempt and compared with the device uptime after it
        /// has been multiplied by 10.
        /// </summary>
        private int _minUptime;

        /// <summary>
        /// Gives every page the same dictionary. A null argument stands for a device that could not
        /// be queried.
        /// </summary>
        protected virtual void InitializeFields(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            m_activationScreens.ForEach(a => a.InitialValues = receivedValues);
        }

        /// <summary>
        /// Overload for results that hold several models per page; it fills InitialValuesList
        /// instead of InitialValues.
        /// </summary>
        protected virtual void InitializeFields(Dictionary<BLConsts.eConfigPages, List<IModel>> receivedValues)
        {
            m_activationScreens.ForEach(a => a.InitialValuesList = receivedValues);
        }

        protected virtual void SendDataRequest()
        {
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR,
                                    e =>
                                    {
                                        // Busy is cleared first, so every exit path below leaves
                                        // the dialog idle.
                                        IsBusy = false;
                                        if (e == null || e.Error != null)
                                        {
                                            // A session ID of "-1" with a BadValue SNMP status is
                                            // reported as a software version mismatch; any other
                                            // error gets the generic message.
                                            if (e != null && e.Responce != null &&
                                                e.Responce.SessionID == "-1" &&
                                                e.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.BadValue)
                                            {
                                                MessageBoxViewModel.Show(GlobalResource.swVersionMismatch,
                                                                         DisplayName, System.Windows.MessageBoxButton.OK,
                                                                         System.Windows.MessageBoxImage.None);
                                            }
                                            else
                                            {
                                                MessageBoxViewModel.Show(GlobalResource.ERROR_3021_ErrorOccured,
                                                                         DisplayName, System.Windows.MessageBoxButton.OK,
                                                                         System.Windows.MessageBoxImage.None);
                                            }
                                            return;
                                        }

                                        var receivedValues =
                                            e.Responce.DataObject as
                                            Dictionary<BLConsts.eConfigPages, IModel>;
                                        // When the payload is not the expected dictionary, only a
                                        // timeout produces a message and other cases return
                                        // silently. IsDataReceaved then stays as it was, so on
                                        // first load IsPagesDirty remains false.
                                        if (receivedValues == null)
                                        {                                            
                                            if ((int)e.Responce.ErrorStatus == (int)BLConsts.eRespondCodes.snmpReqTimedOut)
                                                MessageBoxViewModel.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, DisplayName,
                                                                     System.Windows.MessageBoxButton.OK,
                                                                     System.Windows.MessageBoxImage.None); 
                                            return;
                                        }
                                        // Monitoring starts before the pages are initialized;
                                        // OnDeactivate stops it.
                                        m_device.StartConfigMonitor(BLConsts.eConfigPages.Monitoring);
                                        InitializeFields(receivedValues);
                                        

                                        IsDataReceaved = true;
                                    });

            // Busy is set after the request is issued. The response callback clears it.
            IsBusy = true;
        }

        protected void Cancel()
        {
            TryClose();
        }

        public void Close()
        {
            TryClose();
        }
        /// <summary>
        /// Follows the same accessible/inaccessible branching as OnViewLoaded.
        /// </summary>
        protected  void PerformRefresh()
        {
            if (!m_device.IsAccessible)
            {
                IsBusy = true;
                InitializeFields((Dictionary<BLConsts.eConfigPages, IModel>)null);
                IsBusy = false;
                IsDataReceaved = true;
            }
            else
                SendDataRequest();
        }

        
        private bool Apply(bool isSentFromOk = false)
        {
            // The first page with errors wins: it is selected, its validation display is turned
            // on, and nothing is written to the device.
            for (var i = 0; i < m_activationScreens.Count; i++)
            {
                if (m_activationScreens[i].IsErrorOnPage)
                {
                    SelectedIndex = i;

                    m_activationScreens[i].ValidationEnabled = true;

                    return false;
                }

            }
            if (!CheckForAlerts())
                return false;

            // The queue is a snapshot of the pages in collection order. SetAllPages consumes it
            // one page per step.
            var pages = new Queue<PageViewModel>(m_activationScreens);
            IsBusy = true;

            if (isSentFromOk)
            {
                // On the OK path, a watcher waits for IsBusy to become false, then unsubscribes
                // and runs CancelCommand, which closes the dialog. Any transition to false
                // triggers it, including the one made when a page's set fails.
                BindNotifier.NotifyOn(this, "IsBusy", (s, v) =>
                {
                    if (IsBusy == false)
                    {
                        BindNotifier.UnNotifyOn(this, "IsBusy");
                        CancelCommand.Execute(null);
                    }
                });
            }
            // Set conditions in the shared pages service are reset before the first page is
            // written.
            _configurationPagesService.ResetSetConditions();
            SetAllPages(pages);
            return true;
        }

        /// <summary>
        /// Returns true to proceed with writing. Each page first builds its warning text, then one
        /// mitigation alert may be added and the collected alerts are shown for confirmation.
        /// </summary>
        private bool CheckForAlerts()
        {
            try
            {
                foreach (PageViewModel page in m_activationScreens)
                {
                    page.CreateWarningMessage();
                }
                // A required reset takes precedence. Only when no page needs a reset does a resync
                // add an alert, with a BTS-specific ID for IBts devices and the CPE ID otherwise.
                if(m_activationScreens.Any(a=>a.IsResetRequired))
                    MultipleAlertsManager.AddAlert(eAlertIds.ApplyChanges_mitigations, eNodeNames.CPE, eSeverities.Information);
                else if (m_activationScreens.Any(a=>a.IsResyncRequired))
                {
                    var alert = eAlertIds.ApplyChanges_mitigationsCPE;
                    if (m_device is IBts)
                        alert = eAlertIds.ApplyChanges_mitigationsBTS;
                    MultipleAlertsManager.AddAlert(alert, eNodeNames.CPE, eSeverities.Information);
                }

                string mitigationsMessage;
                List<IAlert> activeAlerts;
                MultipleAlertsManager.GetAlerts(out mitigationsMessage, out activeAlerts);
                // When the manager returns a null list, no prompt is shown and Apply proceeds.
                // Otherwise alerts are cleared before prompting, so the next Apply starts empty.
                if (activeAlerts != null)
                {
                    MultipleAlertsManager.ClearAlerts();
                    // An empty list gets a plain Yes/No box, and a non-empty list is passed to the
                    // box for display. Answering No resets every page's action flags and cancels
                    // the apply.
                    if (activeAlerts.Count == 0)
                    {
                        if (MessageBoxViewModel.Show(mitigationsMessage, DisplayName,
                                                     System.Windows.MessageBoxButton.YesNo,
                                                     System.Windows.MessageBoxImage.Exclamation)
                            == System.Windows.MessageBoxResult.No)
                        {
                            m_activationScreens.ForEach(a => a.ResetActionFlags());
                            return false;
                        }
                    }
                    else if (MessageBoxViewModel.Show(mitigationsMessage, DisplayName, System.Windows.MessageBoxButton.YesNo,
                                                      System.Windows.MessageBoxImage.Exclamation,
                                                      true, activeAlerts) == System.Windows.MessageBoxResult.No)
                    {
                        m_activationScreens.ForEach(a => a.ResetActionFlags());
                        return false;
                    }
                }
                return true;
            }
            catch (Exception exc)
            {
                // Any exception is logged and treated the same as a declined prompt.
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        /// <summary>
        /// Works through the queue recursively: clean pages are skipped in the same call, and dirty
        /// pages continue from their write callback. An empty queue runs the completion steps.
        /// </summary>
        private void SetAllPages(Queue<PageViewModel> pages)
        {
            if (pages.Count == 0)
            {
                // Only the first MobilityCpeDirectViewModel page is refreshed.
                if (m_activationScreens.Any(a => a is MobilityCpeDirectViewModel))
                    m_activationScreens.First(a => a is MobilityCpeDirectViewModel).RefreshFieldsValues();

                // A non-delayed reset beats a resync. The reset also closes the dialog, yet
                // execution still continues to the delayed and logoff checks below.
                if (m_activationScreens.Any(a => a.IsResetRequired && !a.IsDelayed))
                {
                    SetReset(m_device);
                    IsBusy = false;
                    TryClose();
                }
                else if (m_activationScreens.Any(a => a.IsResyncRequired && !a.IsDelayed))
                {
                    SetReSync(m_device, GetResyncType(), null);
                }

                // Any delayed page starts one timer using the largest DelayedResyncWaitingTime in
                // milliseconds. For example, pages with 5000 and 20000 give a single 20000 ms
                // timer, and busy stays on until it fires.
                if (m_activationScreens.Any(a => a.IsDelayed))
                {
                    IsBusy = true;
                    IsBusyText = GlobalResource.IsBusyTextInProccess;
                    var timer = new System.Timers.Timer(m_activationScreens.Max(a => a.DelayedResyncWaitingTime));
                    // Elapsed runs on a thread-pool thread. It returns if OnDeactivate has already
                    // cleared m_device. It re-checks reset and resync without the IsDelayed
                    // filter, so a non-delayed page's reset or resync can be sent again here.
                    timer.Elapsed += (o, e) =>
                    {
                        timer.Enabled = false;
                        timer.Close();
                        timer = null;
                        if (m_device == null)
                            return;
                        if (m_activationScreens.Any(a => a.IsResetRequired))
                        {
                            SetReset(m_device);
                            IsBusy = false;
                            TryClose();
                        }
                        else if (m_activationScreens.Any(a => a.IsResyncRequired))
                        {
                            SetReSync(m_device, GetResyncType(), null);
                        }
                        m_activationScreens.ForEach(a => a.ResetActionFlags());

                        if (m_activationScreens.Any(a=>a.IsLogOffRequired))
                        {
                            IsLoggingOff = true;
                            IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOff(this);
                        }
                        else
                        {
                            IsBusy = false;
                        }
                    };
                    timer.Start();
                    return;
                }

                // Logoff applies only to non-delayed pages here. Returning skips the
                // ResetActionFlags call below, and busy stays true until logoff closes the dialog.
                if (m_activationScreens.Any(a => a.IsLogOffRequired && !a.IsDelayed))
                {
                    IsLoggingOff = true;
                    IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOff(this);
                    return;
                }
                else
                {
                    IsBusy = false;
                }

                // Reached only when no page is delayed and no logoff was started.
                m_activationScreens.ForEach(a => a.ResetActionFlags());
                return;
            }
            PageViewModel currentPage = pages.Dequeue();
            if (!currentPage.IsPageDirty)
            {
                SetAllPages(pages);
            }
            else
            {
                // The write result is marshalled to the UI thread. On failure, the message names
                // the page, busy is cleared and the sequence stops, so pages still in the queue
                // are not written.
                currentPage.SetDirtyAttributes(e =>{
                    Dispatch.BeginOnUiThread(() =>
                        {
                            if (e == null || e.Error != null)
                            {
                                MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, currentPage.Name, 
                                                         System.Windows.MessageBoxButton.OK, 
                                                         System.Windows.MessageBoxImage.None);
                                IsBusy = false;
                                return;
                            }

                            // For a page with a delayed set, the next page starts after
                            // DelayedSetInterval milliseconds, from the timer's thread rather than
                            // the UI thread.
                            if (currentPage.HasDelayedSet)
                            {
                                var timer = new System.Timers.Timer(currentPage.DelayedSetInterval);
                                timer.Elapsed += (o, ev) =>
                                {
                                    timer.Enabled = false;
                                    timer.Close();
                                    timer = null;
                                    SetAllPages(pages);
                                };
                                timer.Start();
                            }
                            else
                            {
                                SetAllPages(pages);
                            }
                        });
                });
            }
        }

        private BLConsts.ResyncType GetResyncType()
        {
            BLConsts.ResyncType resyncType;
            // Mobility wins if any page asks for it, and it is also the default when no page names
            // a type. Example: pages asking Regular and Mobility give Mobility; pages asking only
            // Regular give Regular.
            if (m_activationScreens.Any(a => a.ResyncType == BLConsts.ResyncType.Mobility))
            {
                resyncType = BLConsts.ResyncType.Mobility;

            }
            else if (m_activationScreens.Any(a => a.ResyncType == BLConsts.ResyncType.Regular))
            {
                resyncType = BLConsts.ResyncType.Regular;
            }
            else
            {
                resyncType = BLConsts.ResyncType.Mobility;
            }
            return resyncType;
        }

        private void SetBuzzerMode(GlobalConsts.BuzzerMode buzzerMode)
        {
            // The mode's enum value is written as an integer and sent with a FLASH_UPCONVERTER
            // request.
            m_device.SetAttributeData(MibAttributes.Buzzer, (int)buzzerMode, 0);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.FLASH_UPCONVERTER, e =>
                {
                    // Failure shows a message on the UI thread. Success updates the cached buzzer
                    // mode in the device's global data.
                    if (e == null || e.Error != null)
                    {
                        System.Windows.Threading.Dispatch.OnUiThread(() =>MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Buzzer",
                        System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None));
                        return;
                    }
                    m_device.GlobalData.BuzzerMode = buzzerMode;
                });
        }

        protected bool IsRadarsRecognized(GlobalConsts.eDFSType dfsType)
        {
            var radarsRecognized = true;
            // Unknown, malfunction and none count as not recognized; every other DFS type returns
            // true.
            switch (dfsType)
            {
                case GlobalConsts.eDFSType.DFS_TYPE_UNKNOWN:
                case GlobalConsts.eDFSType.DFS_TYPE_MALFUNCTION:
                case GlobalConsts.eDFSType.DFS_TYPE_NONE:
                    radarsRecognized = false;
                    break;
            }
            return radarsRecognized;
        }

        protected void RemovePage(int pageIndex)
        {
            // An index at or beyond Count is ignored.
            if(m_activationScreens.Count>pageIndex)
                m_activationScreens.RemoveAt(pageIndex);
        }
        public static string CheckHssConditions(IBts btsDevice, int cbw)
        {
            // Returns an empty string when HSS is unsupported or no conflict applies, otherwise
            // the incompatibility text.
            if (!btsDevice.Support.HssSupported)
                return string.Empty;


            // Only the ATTDD and ATTDG states are checked. First throws InvalidOperationException
            // when no channel-width entry matches cbw.
            if (btsDevice.HssData.HssMonitorData.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.ATTDD ||
                btsDevice.HssData.HssMonitorData.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.ATTDG)
            {
                var channelWidth = btsDevice.ChannelManager.CbwList.First(a => a.CbwValue == cbw);
                var state = channelWidth.ConflictState;
                // Both a plain DFS conflict and a combined HSS/DFS conflict count as incompatible.
                if (state == EConflictStates.ConflictsDFS || state == EConflictStates.ConflictsHSSDFS)
                {
                    return GlobalResource.HssAtddNotCompatible;
                }
            }
            return string.Empty;
        }

        #region Backup/Restore


        // Currently supports only single device
        protected void CheckIfPossibleToDoBackupRestoreAndStart(string type, bool isFullRestore = false)
        {
            // Busy is set before the uptime request so the dialog shows progress at once. A failed
            // request callback logs, clears IsBusy and tells the user before returning.
            IsBusy = true;
            try
            {
                // The minimum uptime is re-read for every attempt. A successful response continues
                // in FinishUpdateUpTime, on whichever thread delivers the callback.
                _minUptime = IoC.Get<ISwuSettings>().DelayTimeBeforeSwuBackRestore;
                m_device.GetDataRequest( BLConsts.eMPBLInterrupts.GET_UP_TIME,
                delegate(AsyncResponceEventArgs<IUIResponse> resp)
                    {
                        if (resp == null || resp.Error != null)
                        {
                            const string error = "ERROR: UpdateUpTime request callback received with an Error.";
                            Trace.WriteLine(error);
                            ErrorLogger.addToLog(error, "", LogLevel.Error);
                            GlobalMethods.Log(error, true);
                            IsBusy = false;
                            Dispatch.OnUiThread(() => MessageBoxViewModel.Show(GlobalResource.ERROR_3021_ErrorOccured,
                                                     DisplayName, MessageBoxButton.OK, MessageBoxImage.None));
                            return;
                        }

                        FinishUpdateUpTime(type, isFullRestore);
                    });
            }
            catch (Exception ex)
            {
                // Exceptions thrown while issuing the request clear busy and are logged without a
                // message to the user.
                IsBusy = false;
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        private void FinishUpdateUpTime(string type, bool isFullRestore = false)
        {
            long updateTime;
            // If SysUpTime does not parse as a long, nothing further happens. Example: "30000"
            // becomes 300000 after the multiplication and is logged as 300 sec.
            if (long.TryParse(m_device.SystemParams.SysUpTime, out updateTime))
            {
                updateTime *= 10; //Convert to Millisecond.
                GlobalMethods.Log("Device ip " + m_device.IpParams.IPAddress + " return with uptime of " + (updateTime / 1000) + " sec"); 
                var timePassedFromLastBackupRestore = (DateTime.Now - _lastBackupRestoreTime).TotalSeconds;
                // When the last backup or restore finished 10 seconds ago or less, the current
                // thread blocks for 10 s before the uptime check.
                if (timePassedFromLastBackupRestore <= MINIMAL_SECONDS_BETWEEEN_BACKUPS)
                    Thread.Sleep(10000);
                if (updateTime > _minUptime)
                {
                    GlobalMethods.Log("Start SWU/Backup process"); 
                    // Only the exact strings "Backup" and "Restore" start work; any other type
                    // does nothing.
                    switch (type)
                    {
                        case "Backup":
                        {
                            BackupData();
                            break;
                        }
                        case "Restore":
                        {
                            RestoreData(isFullRestore);
                            break;
                        }
                    }
                }
                else
                {
                    // If uptime does not exceed the minimum, busy is cleared and the user is told
                    // to retry later. Both values are logged divided by 1000.
                    IsBusy = false;
                    MessageBoxViewModel.Show(
                        string.Format("Can’t start " + type + " – please make sure device is powered for more than 3 min and retry", type),
                        m_runtimeSettings.ManagerName, System.Windows.MessageBoxButton.OK,
                        System.Windows.MessageBoxImage.None);
                    GlobalMethods.Log("Can't start SWU/Backup process because the device with uptime of " + (updateTime / 1000) + " sec and the minimum uptime is " + (_minUptime / 1000)); 
                }
                    
            }
        }

        private void BackupData()
        {
            try
            {
                // Both guards below refuse the operation and call FinishBackupRestore. The first
                // refuses when the manager's address is the broadcast address; the second refuses
                // while an SWU window is open for this device.
                if (m_runtimeSettings.IpAddress.Equals("255.255.255.255"))
                {
                    MessageBoxViewModel.Show(string.Format(GlobalResource.genMsg_IN_BROADCAST_UNSUPPORTED, "Backup"),
                                             m_runtimeSettings.ManagerName, MessageBoxButton.OK,
                                             MessageBoxImage.None);
                    FinishBackupRestore();
                    return;
                }

                var windowFactory = IoC.Get<IWindowFactory>();
                if (windowFactory.IsWindowOpened<IWFHostScreenViewModel>(m_device, "SWU"))
                {
                    MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CloseSWUwindow,
                                             m_runtimeSettings.ManagerName, MessageBoxButton.OK,
                                             MessageBoxImage.None);
                    FinishBackupRestore();
                    return;   
                }

                // A new helper is created for each backup, replacing any previous one.
                _backupRestoreHelper =
                            IoC.Get<ISwuStandAloneProvider>().
                               DeviceBackupRestoreHelper((IRestorable)m_device, GlobalConsts.BackupRestoreModes.Backup);

                if (m_device.IsUlcProduct)
                {
                    IPAddress ip;
                    // ULC backup is refused when the manager's address parses as IPv6.
                    if (IPAddress.TryParse(m_runtimeSettings.IpAddress, out ip) && ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6)
                    {
                        Dispatch.OnUiThread(() =>
                        MessageBoxViewModel.Show(GlobalResource.BackupUlcWhenIPV6, GlobalConsts.SeltaVelName, MessageBoxButton.OK, MessageBoxImage.Hand));
                        FinishBackupRestore();
                    }
                    else
                    {
                        var dialog = new Microsoft.Win32.SaveFileDialog
                        {
                            FileName = string.Format("{0}_{1}.backupl", m_device.IpParams.IPAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy")),
                            DefaultExt = ".backupl",
                            Filter = "Backup File|*.backupl",
                            InitialDirectory = _backupRestoreHelper.DefaultBackupFilePath
                        };

                        var result = dialog.ShowDialog();

                        if (result == true)
                        {
                            if (!String.IsNullOrEmpty(dialog.FileName))
                            {
                                IsBusy = true;
                                // Only these four device kinds take the ULC path, through
                                // ILinuxBackupRestore; the result arrives in
                                // UlcBackupCallbackAction.
                                if (m_device is ICpeRemote || m_device is IBtsPtp || m_device is ICpePtp ||
                                    m_device is ICpeDirect)
                                    (m_device as ILinuxBackupRestore).BackupData(dialog.FileName,
                                                                                 UlcBackupCallbackAction);
                                else
                                {
                                    GlobalMethods.Log("ERROR: unsupported device for ULC backup process");
                                    FinishBackupRestore();
                                }
                            }
                        }
                        else
                        {
                            FinishBackupRestore();
                        }
                    }
                }
                else
                {
                    var dialog = new Microsoft.Win32.SaveFileDialog
                    {
                        FileName = _backupRestoreHelper.DefaultBackupFileName,
                        DefaultExt = ".backup",
                        Filter = "Backup File|*.backup",
                        InitialDirectory = _backupRestoreHelper.DefaultBackupFilePath
                    };
                    // Handlers are subscribed before the dialog opens. Cancelling the dialog calls
                    // FinishBackupRestore, which resets flags but leaves the helper subscribed.
                    InitBackupRestore();

                    var result = dialog.ShowDialog();

                    if (result == true)
                    {
                        if (!String.IsNullOrEmpty(dialog.FileName))
                        {
                            IsBusy = true;
                            // The chosen full path is stored back into DefaultBackupFilePath
                            // before BackupData runs. Completion comes through
                            // OnFinishBackupRestore.
                            _backupRestoreHelper.DefaultBackupFilePath = dialog.FileName;
                            _backupRestoreHelper.BackupData();
                        }
                    }
                    else
                    {
                        FinishBackupRestore();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void UlcBackupCallbackAction(bool succeed, string message)
        {
            // State is reset first. A success replaces the incoming message with the completion
            // text, and a failure appends it to the failure text; both are shown on the UI thread.
            FinishBackupRestore();
            MessageBoxImage icon;
            if (succeed)
            {
                message = GlobalResource.frmCnfgMilRTMsg_BackupCompleted; 
                icon = MessageBoxImage.Asterisk;
            }
            else
            {
                message = GlobalResource.genMsgBackUpFailed + Environment.NewLine + message;
                icon = MessageBoxImage.Hand;
            }
            Dispatch.OnUiThread(() => MessageBoxViewModel.Show(message, GlobalConsts.SeltaVelName, MessageBoxButton.OK, icon));   
        }

        /// <summary>
        /// Stamps the finish time used by the ten-second spacing in FinishUpdateUpTime.
        /// </summary>
        private void FinishBackupRestore()
        {
            IsBusy = false;
            IsBackupRunning = false;
            IsRestoreRunning = false;

            _lastBackupRestoreTime = DateTime.Now;
        }

        protected void RestoreData( bool fullRestore )
        {
            try
            {
                // Uses the same broadcast-address and open-SWU-window guards as BackupData, but
                // this one checks for ISwuMainWindow.
                if (m_runtimeSettings.IpAddress.Equals("255.255.255.255"))
                {
                    MessageBoxViewModel.Show(string.Format(GlobalResource.genMsg_IN_BROADCAST_UNSUPPORTED, "Restore"),
                                             m_runtimeSettings.ManagerName, MessageBoxButton.OK,
                                             MessageBoxImage.None);
                    FinishBackupRestore();
                    return;
                }

                var windowFactory = IoC.Get<IWindowFactory>();
                if (windowFactory.IsWindowOpened<ISwuMainWindow>(m_device, "SWU"))
                {
                    MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CloseSWUwindow,
                                             m_runtimeSettings.ManagerName, MessageBoxButton.OK,
                                             MessageBoxImage.None);
                    FinishBackupRestore();
                    return;
                }
                // Busy is cleared before the restore window opens, because the restore continues
                // in that separate window. A null view model means no window is shown.
                IsBusy = false;
                var vm = RestoreViewModelHelper.GetRestoreViewModel(m_device as IRestorable, true, fullRestore);
                if (vm != null)
                    IoC.Get<IWindowManager>().ShowWindow(vm);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void InitBackupRestore() 
        {
            // The helper is created here only if BackupData has not already made one. The four
            // subscriptions must match those removed in ClearBackupRestoreHelper; otherwise
            // handlers would stack up on a reused helper.
            if (_backupRestoreHelper == null)
            {
                _backupRestoreHelper = IoC.Get<ISwuStandAloneProvider>().
                                             DeviceBackupRestoreHelper((IRestorable)m_device, GlobalConsts.BackupRestoreModes.Backup);
            }
            _backupRestoreHelper.OnFinishBackupRestore += BackupRestoreHelperOnFinishedAction;
            _backupRestoreHelper.OnStartFtpRestore += BackupRestoreHelperOnStartFtpRestore;
            _backupRestoreHelper.OnOpenRestoreWindow += BackupRestoreHelperOnOpenRestoreWindow;
            _backupRestoreHelper.OnValidationMessage += BackupRestoreHelperOnValidationMessage;
        }

        private void ClearBackupRestoreHelper()
        {
            // Unsubscribes the same four handlers and drops the helper, so the next backup builds
            // a fresh one.
            if (_backupRestoreHelper == null)
                return;
            _backupRestoreHelper.OnFinishBackupRestore -= BackupRestoreHelperOnFinishedAction;
            _backupRestoreHelper.OnStartFtpRestore -= BackupRestoreHelperOnStartFtpRestore;
            _backupRestoreHelper.OnOpenRestoreWindow -= BackupRestoreHelperOnOpenRestoreWindow;
            _backupRestoreHelper.OnValidationMessage -= BackupRestoreHelperOnValidationMessage;
            _backupRestoreHelper = null;
        }

        private void BackupRestoreHelperOnStartFtpRestore(string errorMsg, string release, bool askToKeepLicenses)
        {
            // Checkbox text is empty unless keeping licenses should be offered. The release string
            // fills placeholder {0} of the combined message.
            var keepStr = string.Empty;
            if (askToKeepLicenses)
            {
                keepStr = "Keep Licenses";
            }

            bool keepConfigurations;
            var resultYesNo = MessageBoxViewModel.Show(string.Format(errorMsg + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE, release), out keepConfigurations, keepStr, GlobalConsts.SeltaVelName,
                                                       MessageBoxButton.YesNo, MessageBoxImage.Question);
            // The checkbox result becomes KeepLicense, and any answer other than Yes marks the
            // helper as cancelled.
            _backupRestoreHelper.KeepLicense = keepConfigurations;
            _backupRestoreHelper.IsCanceled = resultYesNo != MessageBoxResult.Yes;
        }

        private void BackupRestoreHelperOnOpenRestoreWindow()
        {
            try
            {
                // Flags are reset before the restore window opens. The window receives the
                // configuration the helper read from the backup.
                FinishBackupRestore();

                var windowFactory = IoC.Get<IWindowFactory>();
                windowFactory.CreateOrShowWindow<ConfigurationRestoreViewModel>(m_device, null, _backupRestoreHelper.BackupConfiguration);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void BackupRestoreHelperOnValidationMessage(string msg)
        {
            // Shows the helper's validation text with an error icon and takes no other action.
            MessageBoxViewModel.Show(msg, GlobalConsts.SeltaVelName, MessageBoxButton.OK,
                                     MessageBoxImage.Hand);
        }

        private void BackupRestoreHelperOnFinishedAction(BackupRestoreStatus status)
        {
            // After the status message, flags are reset and the helper is released. Unlike
            // FinishBackupRestore, this does not update _lastBackupRestoreTime.
            RestoreViewModelHelper.DisplayBackupRestoreStatusMessage(status);
            IsBusy = false;
            IsBackupRunning = false;
            IsRestoreRunning = false;
            ClearBackupRestoreHelper();
        }
        #endregion
        protected virtual bool IsMitigationPageRequired(Dictionary<BLConsts.eConfigPages, IModel> receivedValues)
        {
            // Base version never asks for a mitigation page; derived classes may override it.
            return false;
        }
    }
}
