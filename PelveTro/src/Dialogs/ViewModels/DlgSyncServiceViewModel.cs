/*
 * Backs the sync service page of the base station configuration. It takes an ISyncServiceBts from
 * the initial value dictionaries and copies its transparent clock, SyncE, SSM generation and
 * reference clock values into bindable properties. It also builds display text for the reference
 * clock list and for HSUs reported as lacking support. FindDirtyAttributes compares each property
 * with _initialValues and, when asked, also sets the matching MIB attributes on m_device, so the
 * same code serves IsPageDirty and SetDirtyAttributes. After a successful request,
 * UpdateInitialValues moves the edited values into _initialValues, and a change to either state
 * refreshes a shared flag through SharedDataHelper.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using LogoFX.Core;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System.Collections.Extensions;
using Caliburn.Micro;
using LogoFX.Client.Mvvm.ViewModel.Messages;
using LogoFX.Client.Core.Server;
using Telerik.Windows;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// This ViewModel class defines the properties and the fields required for the enter configuration's sync service page.
    /// </summary>
    class SyncServiceViewModel : PageViewModel
    {
        #region Fields

        /// <summary>
        /// Holds the loaded values and, after each successful send, the values that were sent;
        /// every dirty comparison is made against it.
        /// </summary>
        ISyncServiceBts _initialValues;

        private WmuxCommonCS.BLConsts.SyncSrvStates _tcState;
        private WmuxCommonCS.BLConsts.SyncSrvStates _syncEState;
        private bool _isSsmGenerationEnabled;
        private string _referenceClock;

        #endregion

        /// <summary>
        /// Initializes a new instance of Sync Service View Model.
        /// </summary>
        /// <param name="device"></param>
        public SyncServiceViewModel(IDevice device)
            : base(device)
        {
            Name = GlobalResource.SyncServicePageTitle;
        }

        internal override bool IsPageDirty
        {
            get { return FindDirtyAttributes(false); }
        }

        /// <summary>
        /// Sets the initial values.
        /// </summary>
        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            set
            {
                // A dictionary without this page's key, or with a null entry, leaves the page as
                // it was.
                if (!value.ContainsKey(eConfigPages.SyncService))
                {
                    return;
                }

                var values = value[eConfigPages.SyncService];
                if (values == null)
                {
                    return;
                }

                _initialValues = values as ISyncServiceBts;
                InitPageFields();
            }
        }

        /// <summary>
        /// Sets the initial values.
        /// </summary>
        internal override Dictionary<eConfigPages, List<IModel>> InitialValuesList
        {
            set
            {
                if (!value.ContainsKey(eConfigPages.SyncService))
                {
                    return;
                }

                var values = value[eConfigPages.SyncService];
                if (values == null)
                {
                    return;
                }

                // Takes the first ISyncServiceBts in the list; when none is present, the earlier
                // _initialValues is kept and InitPageFields still runs on it.
                if (values.Any(iModel => iModel is ISyncServiceBts))
                {
                    _initialValues = values.First(iModel => iModel is ISyncServiceBts) as ISyncServiceBts;
                }

                InitPageFields();
            }
        }

        /// <summary>
        /// Property containing Transparent Clock state.
        /// </summary>
        public WmuxCommonCS.BLConsts.SyncSrvStates TcState
        {
            get { return _tcState; }
            set
            {
                _tcState = value;
                // Keeps the shared SyncServiceEnabled flag in step with this state.
                UpdateSharedData();
                NotifyOfPropertyChange(() => TcState);
            }
        }

        /// <summary>
        /// Property containing Synchronous Ethernet state.
        /// </summary>
        public WmuxCommonCS.BLConsts.SyncSrvStates SyncEState
        {
            get { return _syncEState; }
            set
            {
                _syncEState = value;
                UpdateSharedData();
                NotifyOfPropertyChange(() => SyncEState);
            }
        }

        /// <summary>
        /// Property containing Synchronous Ethernet's SSM generation.
        /// </summary>
        public bool IsSsmGenerationEnabled
        {
            get { return _isSsmGenerationEnabled; }
            set
            {
                _isSsmGenerationEnabled = value;
                NotifyOfPropertyChange(() => IsSsmGenerationEnabled);
            }
        }

        /// <summary>
        /// Property containing Synchronous Ethernet's reference clock.
        /// </summary>
        public string ReferenceClock
        {
            get { return _referenceClock; }
            set
            {
                _referenceClock = value;
                NotifyOfPropertyChange(() => ReferenceClock);
            }
        }

        /// <summary>
        /// Property containing Synchronous Ethernet's list of reference clocks.
        /// </summary>
        public List<RefClockPair> ReferenceClockList { get; private set; }

        public string NotSupportedSynceAlert { get; private set; }

        public string NotSupported1588TcAlert { get; private set; }

        public bool IsSynceAlertVisible { get; private set; }

        public bool Is1588TcAlertVisible { get; private set; }

        protected override void InitPageFields()
        {
            // Assigning through the properties also runs UpdateSharedData and raises change
            // notifications.
            TcState = _initialValues.TcState;
            SyncEState = _initialValues.SyncEState;
            IsSsmGenerationEnabled = _initialValues.SsmGenerationEnabled;
            ReferenceClockList = GetDisplayRefClockList(_initialValues.ReferenceClockList);
            // ReferenceClockList has a private setter that raises no notification, so the change
            // is announced here.
            NotifyOfPropertyChange(() => ReferenceClockList);
            ReferenceClock = _initialValues.ReferenceClock;
            // The alerts are computed from the states just loaded, since each one checks whether
            // its state is On.
            CheckAndUpdateSynceNotSupportedAlert();
            CheckAndUpdate1588TcNotSupportedAlert();
            UpdateSharedData();
        }

        private void UpdateSharedData()
        {
            // The flag is true when either SyncE or the transparent clock is On; the update is
            // skipped when no helper is attached.
            if (SharedDataHelper != null)
            ((BtsPageDataHelper)SharedDataHelper).SyncServiceEnabled = SyncEState == SyncSrvStates.On || TcState == SyncSrvStates.On;
        }

        private bool FindDirtyAttributes(bool isSetRequired = false)
        {
            // Reset first so an earlier true result does not carry over; each differing field sets
            // it again.
            m_isPageDirty = false;
            if (TcState != _initialValues.TcState)
            {
                if (isSetRequired)
                {
                    // With isSetRequired false, nothing is written, which lets IsPageDirty check
                    // without setting attributes on the device.
                    m_device.SetAttributeData(MibAttributes.SrvSync1588TCEnable, (int)TcState);
                }
                m_isPageDirty = true;
            }
            if (SyncEState != _initialValues.SyncEState)
            {
                if (isSetRequired)
                {
                    m_device.SetAttributeData(MibAttributes.SrvSyncEEnable, (int)SyncEState);
                }
                m_isPageDirty = true;
            }
            // SyncE HSU Settings changed only if the Sync Service is enabled.
            if (SyncEState == SyncSrvStates.On)
            {
                if (IsSsmGenerationEnabled != _initialValues.SsmGenerationEnabled)
                {
                    if (isSetRequired)
                    {
                        // The bool is sent as the TriState enabled or disabled value.
                        m_device.SetAttributeData(MibAttributes.SrvSyncESSMGeneration, IsSsmGenerationEnabled ? (int)TriState.TriStateEnabled : (int)TriState.TriStateDisabled);
                    }
                    m_isPageDirty = true;
                }
                if (!ReferenceClock.Equals(_initialValues.ReferenceClock))
                {
                    if (isSetRequired)
                    {
                        m_device.SetAttributeData(MibAttributes.SrvSyncEDesiredReferenceClock, ReferenceClock);
                    }
                    m_isPageDirty = true;
                }
            }

            return m_isPageDirty;
        }

        private List<RefClockPair> GetDisplayRefClockList(List<string> originalList)
        {
            var refClockList = new List<RefClockPair>();
            // An empty list gives an empty result without touching the data layer.
            if (originalList.Count <= 0)
            {
                return refClockList;
            }

            var dataLayer = IoC.Get<IDataAccess>().DataLayer;
            // A last character of 1 means LAN1, and any other means LAN2. A leading 0 means this
            // base station; otherwise, all characters before the last are parsed as a CPE id. For
            // example, 121 becomes HSU with the registered name of CPE 12 and LAN1, and 02 becomes
            // HBS with m_device.Name and LAN2.
            refClockList.AddRange(originalList.Select(refValue => new {refValue, port = refValue.EndsWith("1") ? "LAN1" : "LAN2"})
                .Select(a => new {a, name = a.refValue.StartsWith("0") ? "HBS: " + m_device.Name : "HSU: " + dataLayer.GetRegisteredCpeNameFromId(int.Parse(a.refValue.Substring(0, a.refValue.Length - 1)))})
                .Select(a => new RefClockPair { DisplayValue = a.name + " (" + a.a.port + ")", RefClockValue = a.a.refValue }));
            return refClockList;
        }

        public void CheckAndUpdateSynceNotSupportedAlert()
        {
            // Reset before the check so the alert clears when SyncE is not On or when no HSU is
            // reported.
            IsSynceAlertVisible = false;
            NotSupportedSynceAlert = string.Empty;
            if (SyncEState == SyncSrvStates.On)
            {
                var dataLayer = IoC.Get<IDataAccess>().DataLayer;
                var notSupportedHsus = dataLayer.GetHsusSyncEServiceNoSupport();
                if (notSupportedHsus.Count > 0)
                {
                    IsSynceAlertVisible = true;
                    NotSupportedSynceAlert = String.Format(GlobalResource.HsusSynceNoSupportNames, GetNames(notSupportedHsus));
                }
            }
            // Notifications are raised on every call because these auto-properties raise none
            // themselves.
            NotifyOfPropertyChange(() => NotSupportedSynceAlert);
            NotifyOfPropertyChange(() => IsSynceAlertVisible);
        }

        public void CheckAndUpdate1588TcNotSupportedAlert()
        {
            Is1588TcAlertVisible = false;
            NotSupported1588TcAlert = string.Empty;
            if (TcState == SyncSrvStates.On)
            {
                var dataLayer = IoC.Get<IDataAccess>().DataLayer;
                var notSupportedHsus = dataLayer.GetHsus1588ServiceNoSupport();
                if (notSupportedHsus.Count > 0)
                {
                    Is1588TcAlertVisible = true;
                    NotSupported1588TcAlert = String.Format(GlobalResource.Hsus1588tcNoSupportNames, GetNames(notSupportedHsus));
                }
            }
            NotifyOfPropertyChange(() => NotSupported1588TcAlert);
            NotifyOfPropertyChange(() => Is1588TcAlertVisible);
        }

        private string GetNames(IList<string> namesList)
        {
            // Each name is followed by a newline, giving one name per line in the alert text; the
            // capacity argument is only an initial size.
            var namesColumn = new StringBuilder(namesList.Count());
            namesList.ForEach(name => namesColumn.Append(name).Append(Environment.NewLine));
            return namesColumn.ToString();
        }

        internal override void UpdateInitialValues()
        {
            // Called from SetDirtyAttributes after a successful response, making the current
            // values the new baseline for IsPageDirty.
            _initialValues.TcState = TcState;
            _initialValues.SyncEState = SyncEState;
            _initialValues.SsmGenerationEnabled = IsSsmGenerationEnabled;
            _initialValues.ReferenceClock = ReferenceClock;
        }

        internal override void SetDirtyAttributes(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            // FindDirtyAttributes sets the changed attributes on m_device before the request sends
            // them; when nothing differs, no request is made and callback is not invoked.
            if (FindDirtyAttributes(true))
            {
                m_device.SetDataRequest(eMPBLInterrupts.MsgConfigurationOperation, (asyncArgs) =>
                {
                    if (asyncArgs != null && asyncArgs.Error == null)
                    {
                        // Only if we succeeded in performing the action, then we update the Initial Values.
                        UpdateInitialValues();
                    }
                    callback(asyncArgs);
                });
            }
        }

        internal override void CreateWarningMessage()
        {
            // The alert is added only when SyncE changes to On, not when it was already On or is
            // turned Off.
            if (SyncEState != _initialValues.SyncEState && SyncEState == SyncSrvStates.On)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(eAlertIds.BspSwitchSyncEMaster, eNodeNames.Btsoam, eSeverities.Minor, string.Empty);
            }
        }         
    }

    /// <summary>
    /// Pairs a raw reference clock value with the display text built for it in
    /// GetDisplayRefClockList.
    /// </summary>
    public class RefClockPair
    {
        public string DisplayValue { get; set; }
        public string RefClockValue { get; set; }
    }
}
