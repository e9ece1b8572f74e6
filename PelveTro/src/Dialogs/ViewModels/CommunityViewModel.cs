/*
 * Backs a dialog where the user enters the device's current read-write community and, for each
 * enabled community (trap, read-only, read-write), a new value typed twice. Field errors come from
 * the IDataErrorInfo indexer once ValidationEnabled is on. OK re-checks the whole page through
 * IsErrorOnPage and, if it is clean, queues one set method per enabled community. SetCommunities
 * runs that queue one step at a time, each step started from the previous step's callback, and
 * builds a summary that it shows before clearing state and closing. After activation the dialog
 * also listens to the device's state machine and closes itself on a communication timeout.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;
using WmuxCommonCS;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System.Windows.Threading;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    class CommunityViewModel : Screen, IDataErrorInfo, ICommunityViewModel, IHaveHelpId
    {
        /// <summary>
        /// Not referenced by any member here.
        /// </summary>
        private const string LINE_DELIMITER = "|";
        private const string WINDOW_TITLE = "Community change";

        /// <summary>
        /// All three sections start enabled, so a fresh dialog validates and sends all three
        /// communities unless the user unchecks some.
        /// </summary>
        private bool m_isWriteCommunityEnabled = true;
        private bool m_isReadCommunityEnabled = true;
        private bool m_isTrapCommunityEnabled = true;
        /// <summary>
        /// Bound by OkCommand's can-execute test; it stays true while at least one section is
        /// enabled.
        /// </summary>
        private bool m_applyEnabled = true;

        /// <summary>
        /// Set to null on a communication timeout when no set is running, so Device can return null
        /// after that.
        /// </summary>
        private IDevice m_device = null;
        private readonly IRuntimeSettings _settings;
        /// <summary>
        /// Queue of set steps for one OK press, created on first use and emptied by Clear after
        /// every run.
        /// </summary>
        private List<Action<ResultCallback<IUIResponse>>> _setActions;
        /// <summary>
        /// Starts true and is ANDed with false by any failed set callback, so a single failure
        /// marks the whole run as failed.
        /// </summary>
        private bool _isSetPerformedsuccessfully = true;
        /// <summary>
        /// Each finished set step appends its own success or failure line, so the text lists
        /// results in the order the steps ran.
        /// </summary>
        private string _summarySetMesage = string.Empty;

        #region Properties
        private string m_windowTitle;
        public string WindowTitle
        {
            get { return m_windowTitle; }
            set
            {
                m_windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }
        public bool IsBusy { get; set; }
        /// <summary>
        /// Always false; this dialog never reports unsaved changes.
        /// </summary>
        public bool IsPageDirty { get { return false; } }

        /// <summary>
        /// Validation starts off, so fields show no errors until OK is first pressed.
        /// </summary>
        public bool ValidationEnabled
        {
            set
            {
                m_beginValidation = value;
                if (m_beginValidation)
                {
                    // Raising change events for every field makes the bound views query the
                    // indexer again, and the indexer updates m_isErrorOnPage.
                    NotifyOfPropertyChange(() => CurrentRWCommunity);
                    NotifyOfPropertyChange(() => WriteCommNew);
                    NotifyOfPropertyChange(() => WriteCommConfirm);
                    NotifyOfPropertyChange(() => ReadCommNew);
                    NotifyOfPropertyChange(() => ReadCommConfirm);
                    NotifyOfPropertyChange(() => TrapCommNew);
                    NotifyOfPropertyChange(() => TrapCommConfirm);
                    // If the error flag is set once the notifications return, validation is
                    // switched back off.
                    if (this.m_isErrorOnPage)
                    {
                        m_beginValidation = false;
                    }
                }
            }
            get { return m_beginValidation; }
        }
        /// <summary>
        /// Checks the whole page, unlike the indexer, which checks one field; the first failing
        /// check returns true.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                // The error texts produced by the checks are discarded; only the pass or fail
                // result is used here.
                string emptyString = string.Empty;
                if (!CheckRwCommunity(CurrentRWCommunity, out emptyString))
                {
                    return true;
                }
                // Each enabled pair is checked in both directions, so the text rules apply to the
                // confirmation as well as to the new value; disabled sections are skipped.
                if (IsWriteCommunityEnabled && !IsCommunityValid(WriteCommNew, WriteCommConfirm, out emptyString))
                {
                    return true;
                }
                if (IsWriteCommunityEnabled && !IsCommunityValid(WriteCommConfirm, WriteCommNew, out emptyString))
                {
                    return true;
                }
                if (IsReadCommunityEnabled && !IsCommunityValid(ReadCommNew, ReadCommConfirm, out emptyString))
                {
                    return true;
                }
                if (IsReadCommunityEnabled && !IsCommunityValid(ReadCommConfirm, ReadCommNew, out emptyString))
                {
                    return true;
                }
                if (IsTrapCommunityEnabled && !IsCommunityValid(TrapCommNew, TrapCommConfirm, out emptyString))
                {
                    return true;
                }
                if (IsTrapCommunityEnabled && !IsCommunityValid(TrapCommConfirm, TrapCommNew, out emptyString))
                {
                    return true;
                }
                return false;
            }
        }
        #endregion Properties

        #region Fields
        private string m_writeCommNew;
        private string m_writeCommConfirm;
        private string m_readCommNew;
        private string m_readCommConfirm;
        private string m_trapCommNew;
        private string m_trapCommConfirm;

        private string m_readWriteCommunity;
        /// <summary>
        /// Overwritten by CheckRwCommunity, UpdateCurrentRwCommunity and GetCommunitiesTochange.
        /// The set methods read it as the prefix of each value they send.
        /// </summary>
        private string m_encryptedRWCommunity;
        private string m_currentReadWriteCommunity;
        private bool m_beginValidation;
        /// <summary>
        /// Holds the result of the most recent indexer check only, because the indexer resets it
        /// before checking each field.
        /// </summary>
        private bool m_isErrorOnPage;
        #endregion Fields

        #region Constructors
        public CommunityViewModel(IDevice device)
        {
            m_device = device;
            _settings = IoC.Get<IRuntimeSettings>();
            // Devices that support multi-user SNMP get a title without the password wording.
            WindowTitle = device.Support.MultiUserSnmpSupported ? "Change Community - " + m_device.Name : "Change Community/Password - " + m_device.Name;
        }
        #endregion Constructors

        #region Overrides
        protected override void OnActivate()
        {
            base.OnActivate();
            // The timeout handler is attached only when a current community is already present at
            // activation.
            if (CurrentRWCommunity != null)
            {
                AddEvents();                  
            }
        }
        #endregion Overrides

        /// <summary>
        /// Subscribes to the device's state machine so a communication timeout can close the
        /// dialog.
        /// </summary>
        private void AddEvents()
        {
            m_device.StateMachine.TransitionCompleted +=
                new WmuxCommonCS.TransitionCompletedEventHandler(
                    StateMachineTransitionCompleted);
        }

        /// <summary>
        /// Called by Cancel and by the timeout handler; removing a handler that was never added
        /// does nothing in C#.
        /// </summary>
        private void RemoveEvents()
        {
            m_device.StateMachine.TransitionCompleted -=
                new WmuxCommonCS.TransitionCompletedEventHandler(
                    StateMachineTransitionCompleted);
        }

        /// <summary>
        /// Each device kind has its own timeout event ID, so the device type picks which ID counts
        /// as a timeout; any other event leaves the dialog open.
        /// </summary>
        private void StateMachineTransitionCompleted(
            Object sender, TransitionCompletedEventArgs e)
        {
            bool comm_timeout = false;

            if (m_device is ICpeRemote
                && e.EventID == (ushort)WmuxCommonCS.BLConsts.MPBLEvents.BLEvent_Remote_CommTimeout)
            {
                comm_timeout = true;
            }
            else if (m_device is ICpeDirect
                && e.EventID == (ushort)WmuxCommonCS.BLConsts.MPBLEvents.BLEvent_Direct_CommTimeout)
            {
                comm_timeout = true;
            }
            else if (m_device is IBts
                && e.EventID == (ushort)WmuxCommonCS.BLConsts.MPBLEvents.BLEvent_Bts_CommTimeout)
            {
                comm_timeout = true;
            }
            else if (m_device is ISyncDevice
                && e.EventID == (ushort)WmuxCommonCS.BLConsts.MPBLEvents.BLEvent_SyncAndDevice_CommTimeout)
            {
                comm_timeout = true;
            }

            if (comm_timeout == true)
            {
                RemoveEvents();

                // While queued sets are running, their callbacks still use the device.
                if (!IsBusy)
                {
                    m_device = null;
                }

                // The event may arrive off the UI thread, so the close is marshalled to the
                // dispatcher.
                Dispatch.OnUiThread(delegate()
                {
                    // Close Screen
                    this.TryClose();
                });
            }
        }

        /// <summary>
        /// Offers the forgotten-community dialog. Secured security mode, and devices for which the
        /// helper says the password cannot be restored, both get the same message and stop here.
        /// </summary>
        private void CommunityFromDialog()
        {
            if (BLConsts.SecurityMode.Secured == m_device.Security.SecurityMode)
            {
                MessageBoxViewModel.Show(GlobalResource.LinkPasswordWhenModeSecured, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                return;
            }

            if (!UiHelper.CanRestoreForgottenPasswordForDevice(this.m_device))
            {
                MessageBoxViewModel.Show(GlobalResource.LinkPasswordWhenModeSecured, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                return;
            }

            // ShowDialog blocks until the child dialog closes, so its result is read straight
            // afterwards.
            var vm = new ForgotCommunityViewModel(this.m_device, false);
            IoC.Get<IWindowManager>().ShowDialog(vm);
            if (!vm.IsSuccessfull)
            {
                return;
            }
            // A successful recovery replaces the current community with the value the child dialog
            // returned.
            this.UpdateCurrentRwCommunity(vm.AlternativeCommunity);
        }
        
        private void OnOkPressed()
        {
            // Switching validation on first makes every field show its error before the page-wide
            // check decides whether to go on.
            ValidationEnabled = true;
            if (IsErrorOnPage)
            {
                return;
            }
            GetCommunitiesTochange();
        }

        private void Cancel()
        {
            RemoveEvents();
            this.TryClose();
        }

        /// <summary>
        /// Resets the queue and the run's result state so the next OK press starts fresh.
        /// </summary>
        private void Clear()
        {
            _setActions.Clear();
            _isSetPerformedsuccessfully = true;
            _summarySetMesage = string.Empty;
        }

        /// <summary>
        /// Builds the queue for one OK press and starts it. Failures before any set step is sent
        /// show a general failure message instead.
        /// </summary>
        private void GetCommunitiesTochange()
        {
            try
            {
                if (_setActions == null)
                {
                    _setActions = new List<Action<ResultCallback<IUIResponse>>>();
                }

                // The current community is encrypted here, so every queued step uses the same
                // prefix.
                m_encryptedRWCommunity = CAESCrypto.EncryptString(CurrentRWCommunity);
                
                // An empty encryption result aborts before anything is queued or sent.
                if (string.IsNullOrEmpty(m_encryptedRWCommunity))
                {
                    MessageBoxViewModel.Show(GlobalConsts.WmuxGeneralFailure, WINDOW_TITLE, MessageBoxButton.OK, MessageBoxImage.None, false, null);    
                    return;
                }

                // Steps are queued in the order trap, read-only, read-write, and SetCommunities
                // runs them in that order.
                if (IsTrapCommunityEnabled)
                {
                    _setActions.Add(SetTrapCommunity);
                }
                
                if (IsReadCommunityEnabled)
                {
                    _setActions.Add(SetReadOnlyCommunity);
                }
                
                if (IsWriteCommunityEnabled)
                {
                    _setActions.Add(SetReadWriteCommunity);
                }

                // With no section enabled nothing is sent, IsBusy stays false and the dialog stays
                // open.
                if(_setActions.Count>0)
                {
                    int i = 0;
                    IsBusy = true;
                    SetCommunities(i);    
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Raises the error flag so ValidationEnabled's setter switches validation off if
                // it is set again.
                this.m_isErrorOnPage = true;
                MessageBoxViewModel.Show(GlobalConsts.WmuxGeneralFailure, WINDOW_TITLE, MessageBoxButton.OK, MessageBoxImage.None, false, null);  
            }
        }

        /// <summary>
        /// Runs step counter, and its callback calls this method again with counter + 1. Once
        /// counter reaches the queue length, the run ends. Example with three steps where the
        /// second fails: 0 succeeds, giving 1; 1 fails, so counter becomes 3 and then 4; 4 is not
        /// below 3, so the read-write step is never sent.
        /// </summary>
        private void SetCommunities(int counter)
        {
            if (counter < _setActions.Count)
            {
                _setActions[counter].Invoke(
                    e =>
                        {
                            // A null response counts as a failure, matching the checks inside the
                            // set methods.
                            if (e != null && e.Error == null)
                            {
                                int newCount = ++counter;
                                SetCommunities(newCount);   
                            }
                            else
                            {
                                // Jumping past the end skips all remaining steps, so one failure
                                // stops the rest.
                                counter = _setActions.Count;
                                int newCount = ++counter;
                                SetCommunities(newCount);                                
                            }
                        });
            }
            else
            {
                // IsBusy is cleared before the summary is shown, so a later timeout can again
                // release the device.
                IsBusy = false;
                if (_isSetPerformedsuccessfully)
                {
                    MessageBoxViewModel.Show(_summarySetMesage, "Community change - Set succeeded", MessageBoxButton.OK, MessageBoxImage.None, false, null);    
                }
                else
                {
                    MessageBoxViewModel.Show(_summarySetMesage, "Community change - Error", MessageBoxButton.OK, MessageBoxImage.None, false, null);    
                }

                // Clear runs before Cancel, so the queue is empty by the time the handler is
                // removed and the dialog closes.
                Clear();
                Cancel();
            }
        }

        /// <summary>
        /// Stages the new trap community as a New-class attribute and then sends the trap config
        /// interrupt; the staged attribute comes first because the request is what applies it.
        /// </summary>
        private void SetTrapCommunity(ResultCallback<IUIResponse> callback)
        {
            // The sent value is the encrypted current community, a dot and the plain new trap
            // text; for example a prefix "E" and a new value "trap1" give "E.trap1".
            _newCommunityValue = m_encryptedRWCommunity + "." + TrapCommNew;
            m_device.SetAttributeData(MibAttributes.TrapCommunity, _newCommunityValue, (ushort)BLConsts.DataClass.New);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.INTERRUPT_COMMUNITY_CONFIG_TRAP_IDX, new ResultCallback<IUIResponse>(e =>
            {
                bool trapSucceeded = false;
                // A null response or one carrying an error adds the failure line and clears the
                // run's success flag.
                if (e == null || e.Error != null)
                {
                    ErrorLogger.addToLog(WINDOW_TITLE, "ERROR: Callback received with an Error.");
                    _summarySetMesage += GlobalConsts.WmuxTrapCommunityFailed;
                    _isSetPerformedsuccessfully &= trapSucceeded;
                }
                else
                {
                    _summarySetMesage += GlobalConsts.WmuxTrapCommunitySucceed;
                    // Only a local device also updates the runtime settings with the new plain
                    // value.
                    if (m_device.IsLocal)
                    {
                        _settings.TrapCommunity = TrapCommNew;
                    }
                }
                _summarySetMesage += Environment.NewLine;
                // Always called after the summary line is added, so SetCommunities continues or
                // stops with the result in place.
                callback(e);
            }));    
        }

        private void SetReadOnlyCommunity(ResultCallback<IUIResponse> callback)
        {
            // Built the same way as the trap value: encrypted current community, a dot and the
            // plain new read-only text.
            _newCommunityValue = m_encryptedRWCommunity + "." + ReadCommNew;
            m_device.SetAttributeData(MibAttributes.ReadCommunity, _newCommunityValue, (ushort) BLConsts.DataClass.New);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.INTERRUPT_COMMUNITY_CONFIG_RD_IDX, new ResultCallback<IUIResponse>(e =>
            {
                bool readSucceeded = false;
                if (e == null || e.Error != null)
                {
                    ErrorLogger.addToLog(WINDOW_TITLE, "ERROR: Callback received with an Error.");
                    _summarySetMesage += GlobalConsts.WmuxReadCommunityFailed;
                    _isSetPerformedsuccessfully &= readSucceeded;
                }
                else
                {
                    _summarySetMesage += GlobalConsts.WmuxReadCommunitySucceed;
                    if (m_device.IsLocal)
                    {
                        _settings.ReadOnlyCommunity = ReadCommNew;
                        // A null write argument leaves the stored read-write community as it is.
                        IoC.Get<IDataAccess>().UpdateCommunities(ReadCommNew, null);
                    }
                }
                _summarySetMesage += Environment.NewLine;
                callback(e);
            }));
        }

        /// <summary>
        /// Unlike the other two steps, the new read-write community is itself encrypted before it
        /// is joined to the encrypted current community.
        /// </summary>
        private void SetReadWriteCommunity(ResultCallback<IUIResponse> callback)
        {
            string encryptedRwCommunity = CAESCrypto.EncryptString(WriteCommNew);
            // The request and its callback are sent only when encryption returns text; otherwise
            // this method returns without calling callback.
            if (!string.IsNullOrEmpty(encryptedRwCommunity))
            {
                _newCommunityValue = m_encryptedRWCommunity + "." + encryptedRwCommunity;
                m_device.SetAttributeData(MibAttributes.ReadWriteCommunity, _newCommunityValue, (ushort) BLConsts.DataClass.New);
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.INTERRUPT_COMMUNITY_CONFIG_WR_IDX, new ResultCallback<IUIResponse>(e =>
                {
                    bool writeCommSucceeded = false;
                    if (e == null || e.Error != null)
                    {
                        ErrorLogger.addToLog(WINDOW_TITLE, "ERROR: Callback received with an Error.");
                        _summarySetMesage += GlobalConsts.WmuxReadWriteCommunityFailed;
                        _isSetPerformedsuccessfully &= writeCommSucceeded;
                    }
                    else
                    {
                        _summarySetMesage += GlobalConsts.WmuxReadWriteCommunitySucceed;
                        if (m_device.IsLocal)
                        {
                            _settings.ReadWriteCommunity = WriteCommNew;
                            // Mirrors the read-only step: the read-only argument is null and only
                            // the read-write value changes.
                            IoC.Get<IDataAccess>().UpdateCommunities(null, WriteCommNew);
                        }
                    }
                    _summarySetMesage += Environment.NewLine;
                    callback(e);
                }));
            }
            
        }

        #region Buttons
        public string HelpID
        {
            get
            {
                // Uses the full type name as the help key.
                return this.GetType().ToString();
            }
        }

        /// <summary>
        /// Turning a section on re-enables Apply outright; turning it off clears both of its text
        /// fields and recomputes Apply from all three flags.
        /// </summary>
        public bool IsWriteCommunityEnabled
        {
            get { return m_isWriteCommunityEnabled; }
            set
            {
                m_isWriteCommunityEnabled = value;
                if (value)
                {
                    ApplyEnabled = true;
                }
                else
                {
                    // Clearing the fields raises their change events, so any error shown on them
                    // is re-evaluated, and the indexer skips disabled sections.
                    WriteCommNew = string.Empty;
                    WriteCommConfirm = string.Empty;
                    UpdateEnableButtonState();
                }
            }
        }

        public bool IsReadCommunityEnabled
        {
            get { return m_isReadCommunityEnabled; }
            set
            {
                m_isReadCommunityEnabled = value;
                if (value)
                {
                    ApplyEnabled = true;
                }
                else
                {
                    ReadCommNew = string.Empty;
                    ReadCommConfirm = string.Empty;
                    UpdateEnableButtonState();    
                }
                
            }
        }

        public bool IsTrapCommunityEnabled
        {
            get { return m_isTrapCommunityEnabled; }
            set
            {
                m_isTrapCommunityEnabled = value;
                if (value)
                {
                    ApplyEnabled = true;
                }
                else
                {
                    TrapCommNew = string.Empty;
                    TrapCommConfirm = string.Empty;
                    UpdateEnableButtonState();  
                }
                    
            }
        }

        public ICommand ForgotCommunityCommand
        {
            get
            {
                // Each read of these command properties builds a new command object.
                return ActionCommand<object>.When(a => true).Do(a => CommunityFromDialog());
            }
        }

        public ICommand OkCommand
        {
            get
            {
                // The OK command can run only while ApplyEnabled is true, so with all three
                // sections off OK stays disabled.
                return ActionCommand<object>.When(a => ApplyEnabled).Do(a => OnOkPressed());
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(a => Cancel());
            }
        }

        public bool ApplyEnabled
        {
            get { return m_applyEnabled; }
            set
            {
                m_applyEnabled = value;
                NotifyOfPropertyChange(() => ApplyEnabled);
            }
        }
        #region Current Community
        public string CurrentRWCommunity
        {
            get { return m_readWriteCommunity; }
            set { m_readWriteCommunity = value;
            NotifyOfPropertyChange(() => CurrentRWCommunity);
            }
        }

        #endregion Current Community

        #region RW
        /// <summary>
        /// Each New and Confirm setter raises change events for both fields of its pair, so a
        /// mismatch error goes away on both as soon as they match.
        /// </summary>
        public string WriteCommNew
        {
            get { return m_writeCommNew; }
            set
            {
                m_writeCommNew = value; 
                NotifyOfPropertyChange(() => WriteCommNew);
                NotifyOfPropertyChange(() => WriteCommConfirm);
                
            }
        }

        public string WriteCommConfirm
        {
            get { return m_writeCommConfirm; }
            set
            {
                m_writeCommConfirm = value;
                NotifyOfPropertyChange(() => WriteCommConfirm);
                NotifyOfPropertyChange(() => WriteCommNew);
                
            }
        }
        #endregion RW

        #region RO
        public string ReadCommNew
        {
            get { return m_readCommNew; }
            set
            {
                m_readCommNew = value;
                NotifyOfPropertyChange(() => ReadCommNew);
                NotifyOfPropertyChange(() => ReadCommConfirm);
                
            }
        }

        public string ReadCommConfirm
        {
            get { return m_readCommConfirm; }
            set
            {
                m_readCommConfirm = value;
                NotifyOfPropertyChange(() => ReadCommConfirm);
                NotifyOfPropertyChange(() => ReadCommNew);
                
            }
        }
        #endregion RO

        #region Trap
        public string TrapCommNew
        {
            get { return m_trapCommNew; }
            set
            {
                m_trapCommNew = value;
                NotifyOfPropertyChange(() => TrapCommNew);
                NotifyOfPropertyChange(() => TrapCommConfirm);
                
            }
        }

        public string TrapCommConfirm
        {
            get { return m_trapCommConfirm; }
            set
            {
                m_trapCommConfirm = value;
                NotifyOfPropertyChange(() => TrapCommConfirm);
                NotifyOfPropertyChange(() => TrapCommNew);
                
            }
        }
        #endregion Trap

        #endregion Buttons
        

        private void UpdateEnableButtonState()
        {
            // For example, turning off trap and read-only while read-write stays on keeps Apply
            // enabled; turning off all three disables it.
            ApplyEnabled = IsTrapCommunityEnabled || IsReadCommunityEnabled || IsWriteCommunityEnabled;
        }

        /// <summary>
        /// Can be null after a communication timeout that arrived while no set was running.
        /// </summary>
        public IDevice Device { get { return m_device; } }
        
        /// <summary>
        /// check only valid text of rw community
        /// </summary>
        private bool CheckRwCommunity(string currentCommunity, out string errMessage)
        {
            // Preset to the wrong-community message, so a failed text check that leaves it
            // unchanged, or an exception, still reports that message.
            errMessage = GlobalConsts.WmuxWrongRWCommunity;
            try
            {
                // The device's Ethernet MAC address is passed to the shared text check alongside
                // the community text.
                if (!GlobalMethods.isCommunityTextValid(currentCommunity, ref errMessage, m_device.Product.EthMacAddress))
                {
                    return false;
                }
                // Besides checking, this refreshes m_encryptedRWCommunity from the stored current
                // community whenever one is held.
                if (this.m_currentReadWriteCommunity != null)
                {
                    this.m_encryptedRWCommunity = CAESCrypto.EncryptString(this.m_currentReadWriteCommunity);
                }
                // On success the error text is cleared, so the indexer shows no message for this
                // field.
                errMessage = string.Empty;
                return true;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Sets the current community to newCommunityStr when it is given
        /// </summary>
        private void UpdateCurrentRwCommunity(string newCommunityStr)
        {
            try
            {
                if (string.IsNullOrEmpty(newCommunityStr))
                {
                    this.m_currentReadWriteCommunity = CurrentRWCommunity;
                    if (string.IsNullOrEmpty(m_currentReadWriteCommunity))
                    {
                        // An empty current community is logged and nothing else changes.
                        this.m_currentReadWriteCommunity = string.Empty;
                        ErrorLogger.addToLog("ERROR: Failed to retrieve community string.", "Community Change");
                        return;
                    }
                    this.m_encryptedRWCommunity = newCommunityStr;
                    if (string.IsNullOrEmpty(m_encryptedRWCommunity))
                    {
                        this.m_encryptedRWCommunity = string.Empty;
                        ErrorLogger.addToLog("ERROR: Failed to Encrypt community string.", "Community Change");
                        return;
                    }
                }
                else
                {
                    this.m_encryptedRWCommunity = newCommunityStr;
                }
                // The shown current community becomes whatever m_encryptedRWCommunity now holds,
                // which raises its change event.
                this.CurrentRWCommunity = m_encryptedRWCommunity;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// check only valid text. 
        /// </summary>
        private bool IsCommunityValid(string newCommunityStr, string confirmedCommStr, out string errMessage)
        {
            try
            {
                // Checks in order: shared text rules, postfix rules, non-empty confirmation, exact
                // match, then the two literal values that are refused. The first failure sets the
                // message and returns false.
                errMessage = string.Empty;
                if (!GlobalMethods.isCommunityTextValid(newCommunityStr, ref errMessage, m_device.Product.EthMacAddress))
                {
                    return false;
                }
                if (!GlobalMethods.isCommunityPostfixValid(newCommunityStr, ref errMessage))
                {
                    return false;
                }
                // For example, a valid "abc" with an empty confirmation fails here with the
                // empty-string message before the match check.
                if (string.IsNullOrEmpty(confirmedCommStr))
                {
                    errMessage = GlobalConsts.WmuxCommunityStringEmpty;
                    return false;
                }
                // The comparison is ordinal and case-sensitive, so "Abc" and "abc" count as a
                // mismatch.
                if (!newCommunityStr.Equals(confirmedCommStr))
                {
                     errMessage = GlobalConsts.WmuxCommunitiesMismatch;
                    return false;
                }
                // These two exact values are refused with the set-to-default error even when both
                // fields match.
                if ((newCommunityStr.Equals("public-bru1")) ||
                    (newCommunityStr.Equals("public-bru4097")))
                {
                    errMessage = GlobalConsts.WmuxSetToDefaultError;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Exceptions from the helpers are logged, and the field shows a generic message.
                errMessage = "General error.";
                return false;
            }
        }

        /// <summary>
        /// Empty: errors are reported per field through the indexer only.
        /// </summary>
        public string Error
        {
            get
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// Called by WPF binding for each field. It returns that field's error text and, as a side
        /// effect, records in m_isErrorOnPage whether that field failed.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                // Before the first OK press every field reports no error.
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }

                // Reset on every call, so the flag reflects only the field checked last.
                m_isErrorOnPage = false;
                string errMessage = string.Empty;
                
                switch (columnName)
                {
                    
                    case "CurrentRWCommunity":
                        m_isErrorOnPage = !CheckRwCommunity(CurrentRWCommunity, out errMessage);
                        break;
                    
                    case "WriteCommNew":
                        // Disabled sections report no error and leave the flag false.
                        if (!IsWriteCommunityEnabled)
                        {
                            break;
                        }
                        m_isErrorOnPage = !IsCommunityValid(WriteCommNew, WriteCommConfirm, out errMessage);
                        break;
                    
                    case "WriteCommConfirm":
                        if (!IsWriteCommunityEnabled)
                        {
                            break;
                        }
                        m_isErrorOnPage = !IsCommunityValid(WriteCommConfirm, WriteCommNew, out errMessage);
                        break;
                    
                    case "ReadCommNew":
                        if (!IsReadCommunityEnabled)
                        {
                            break;
                        }
                        m_isErrorOnPage = !IsCommunityValid(ReadCommNew, ReadCommConfirm, out errMessage);
                        break;
                    
                    case "ReadCommConfirm":
                        if (!IsReadCommunityEnabled)
                        {
                            break;
                        }
                        m_isErrorOnPage = !IsCommunityValid(ReadCommConfirm, ReadCommNew, out errMessage);
                        break;
                    
                    case "TrapCommNew":
                        if (!IsTrapCommunityEnabled)
                        {
                            break;
                        }
                        m_isErrorOnPage = !IsCommunityValid(TrapCommNew, TrapCommConfirm, out errMessage);
                        break;
                    
                    case "TrapCommConfirm":
                        if (IsTrapCommunityEnabled)
                        {
                            m_isErrorOnPage = !IsCommunityValid(TrapCommConfirm, TrapCommNew, out errMessage);
                        }
                        break;
                    
                    default:
                        break;
                }
                // Unknown column names fall through with an empty message and a cleared flag.
                return errMessage;
            }
        }

        /// <summary>
        /// Shared by the three set methods; it holds the value most recently staged on the device.
        /// </summary>
        private string _newCommunityValue;
    }
}
