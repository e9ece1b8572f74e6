/*
 * Base view model for one page of a device configuration or activation dialog, wrapping one device
 * that the constructor stores and watches for property changes until Dispose detaches it. Derived
 * pages fill in the empty virtual hooks: an InitialValues setter receives a per-page snapshot,
 * InitPageFields copies it into bound fields, SetDirtyAttributes sends changes and
 * UpdateInitialValues re-bases the snapshot afterwards. Flags such as IsResyncRequired,
 * IsResetRequired, IsLogOffRequired and DelayedSetInterval are raised while changes are applied
 * and cleared together by ResetActionFlags. IDataErrorInfo defaults to no errors, and HelpID
 * derives a help key from the concrete type and the device kind.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;

using PelveTro.Dialogs.ViewModels.Pages;

using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;

using WmuxDALIntefaces;
using BrireNor;
using LogoFX.Infra;

#endregion

namespace PelveTro.Dialogs.ViewModels
{
    public abstract class PageViewModel : Screen, IDataErrorInfo, IHaveHelpId, IDisposable
    {
        protected const int MIN_SSID_LENGTH = 8; 
        protected const int MIN_NETID_LENGTH=4;

        public Action<bool> CustomAction { get; set; }
        protected IDevice m_device;

        /// <summary>
        /// Backing flag for IsPageDirty; derived pages recompute it whenever they compare their
        /// fields with the snapshot.
        /// </summary>
        protected bool m_isPageDirty;

        internal virtual bool IsPageDirty
        {
            get { return m_isPageDirty; }
        }
        
        internal virtual bool IsErrorOnPage
        {
            get { return m_isErrorOnPage; }
        }
        /// <summary>
        /// Backs ValidationEnabled; derived IDataErrorInfo indexers read it to decide whether to
        /// report errors at all.
        /// </summary>
        protected bool m_beginValidation;

        internal virtual bool IsValid
        {
            get { return m_bIsValid; }
            set { m_bIsValid = value; }
        }
        protected bool m_bIsValid;

        internal virtual bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set { m_beginValidation = value; }
        }

        protected bool m_bIsConfig;
        protected bool m_isErrorOnPage;

        /// <summary>
        /// Setter-only hook: the base ignores the dictionary, so a page that needs its initial
        /// values must override this.
        /// </summary>
        internal virtual Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set{ } 
        }

        internal virtual Dictionary<BLConsts.eConfigPages, List<IModel>> InitialValuesList
        {
            set { } 
        }

        private bool _debugTrace;
        internal bool DebugTrace
        {
            get { return _debugTrace; }
        }

        private string _name;
        public string Name
        {
            get { return _name; }
            set
            {
                _name = value;
                NotifyOfPropertyChange(() => Name);
            }
        }

        public IDevice Model
        {
            get { return m_device; }
        }

        internal bool IsResyncRequired
        {
            get;
            set;
        }

        internal BLConsts.ResyncType ResyncType { get; set; }

        internal bool IsResetRequired
        {
            get;
            set;
        }

        internal bool IsLogOffRequired
        {
            get;
            set;
        }
        public bool IsConfig
        {
            get { return m_bIsConfig; }
            set
            {
                m_bIsConfig = value;
                NotifyOfPropertyChange(() => IsConfig);
            }
        }

        public bool IsDelayed
        {
            get;
            set;
        }

        public int DelayedResyncWaitingTime
        {
            get;
            protected set;
        }

        public IDevice Device
        {
            get { return m_device; }
        }

        internal bool HasDelayedSet
        {
            get;
            set;
        }

        internal int DelayedSetInterval
        {
            get;
            set;
        }

        /// <summary>
        /// Returns false, after logging, when the device is not a CPE; otherwise true for any of
        /// the three registered or passive link states.
        /// </summary>
        public virtual bool LinkStateIsRegisteredOrRegPassive
        {
            get
            {
                var cpe = m_device as ICpe;
                if (cpe == null)
                {
                    ErrorLogger.addToLog("Device is not of ICpe type", "Returning false");
                    return false;
                }
                return cpe.LinkState == BLConsts.eCpeStates.eRegistered
                       || cpe.LinkState == BLConsts.eCpeStates.eRegPassive
                       || cpe.LinkState == BLConsts.eCpeStates.eRegisteredPassive;
            }
        }

        #region Constructors

        /// <summary>
        /// The device subscription starts here, so OnModelPropertyChanged can fire before a derived
        /// constructor has finished; Dispose must run to drop it, since the event otherwise keeps
        /// this page reachable from the device. IsValid starts true.
        /// </summary>
        protected PageViewModel( IDevice device)
        {
            m_device = device;
            AddEvents();

            _debugTrace = true;

            m_bIsValid = true;
            m_settings =  IoC.Get<IRuntimeSettings>();
        }

       
        #endregion

        #region Base Methods Overriding

        

        #endregion

        #region Methods

         /// <summary>
        /// Updates the initial values of the page after applying the configurations.
        /// </summary>
        internal virtual void UpdateInitialValues()
        {
        }

        internal virtual void CreateWarningMessage()
        {            
        }

        /// <summary>
        /// Re-reads the fields from the page's snapshot, which discards unsaved edits in pages
        /// whose InitPageFields reloads from it.
        /// </summary>
        internal virtual void RefreshFieldsValues()
        {
            InitPageFields();
        }

        internal virtual void SetDirtyAttributes(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
        }

        /// <summary>
        /// Clears the reset, log-off, resync and delay flags and zeroes DelayedSetInterval, so the
        /// next apply's SetMaxDalayedInterval calls start from 0; ResyncType is left unchanged.
        /// </summary>
        internal void ResetActionFlags()
        {
            IsResetRequired = false;
            IsLogOffRequired = false;
            IsResyncRequired = false;
            IsDelayed = false;
            HasDelayedSet = false;
            DelayedSetInterval = 0;
        }

        internal virtual void StateChanged(object sender, TransitionCompletedEventArgs e)
        {
        }
        /// <summary>
        /// Initializes control elemnts of the page.
        /// </summary>
        protected virtual void InitPageFields()
        {
        }

        protected virtual void AddDirtyValuestToSetList()
        {
        }

        protected virtual void OnModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
        }

        private List<string> m_cpeNamesList;
        /// <summary>
        /// Copies the sector's CPE collection before reading names. With no sector it returns
        /// early, leaving any earlier list in place, or null if none was ever built.
        /// </summary>
        protected void CreateCpeNamesList()
        {
            if (IoC.Get<IDataAccess>().Sector == null)
            {
                return;
            }
            List<IDevice> TempList = new List<IDevice>(IoC.Get<IDataAccess>().Sector.Cpes);
            m_cpeNamesList = new List<string>(TempList.Count);
            for (int i = 0; i < TempList.Count; ++i)
            {
                m_cpeNamesList.Add(TempList[i].Name);
            }

        }

        /// <summary>
        /// Keeps the largest interval requested: after ResetActionFlags, calls with 5 then 3 leave
        /// 5, and a value of 0 or below never replaces the starting 0.
        /// </summary>
        protected void SetMaxDalayedInterval(int interval)
        {
            if (interval > DelayedSetInterval)
            {
                DelayedSetInterval = interval;
            }
        }

        protected IRuntimeSettings m_settings;

        public IRuntimeSettings Settings
        {
            get { return m_settings; }
        }

        public PageDataHelper SharedDataHelper { get; set; }

        #endregion

        /// <summary>
        /// Marks the page selected, then Refresh raises change notification for every property so
        /// the view re-reads all bindings.
        /// </summary>
        public virtual void OnActivate()
        {
            base.OnActivate();
            IsPageSelected = true;
            Refresh();

        }

        public virtual void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            IsPageSelected = false;
        }

        /// <summary>
        /// Only ever sets the flag; ResetActionFlags clears it. Throws if called after Dispose has
        /// cleared the device.
        /// </summary>
        protected void UpdateIsResyncIfNeed()
        {
            if (m_device.Support.IsResyncOnChangeSupportedByVer)
            {
                IsResyncRequired = true;
            }
        }

        #region Private

        private void AddEvents()
        {
            var propChanged = m_device as INotifyPropertyChanged;
            if (propChanged != null)
            {
                propChanged.PropertyChanged += OnModelPropertyChanged;
            }
           
        }

        private void RemoveEvents()
        {
            var propChanged = m_device as INotifyPropertyChanged;
            if (propChanged != null)
            {
                propChanged.PropertyChanged -= OnModelPropertyChanged;
            }
        }

        #endregion

        public bool IsPageSelected { get; private set; }


        /// <summary>
        /// Appends a suffix to the full type name: in config mode a BTS gives ConfigHbs, a direct
        /// CPE ConfigDirect, any other device ConfigHsu; otherwise Activation. A SystemViewModel
        /// configuring a BTS yields PelveTro.Dialogs.ViewModels.SystemViewModelConfigHbs. The BTS
        /// test runs first, so it wins if both interfaces match.
        /// </summary>
        public string HelpID
        {
            get 
            {
                string cfgStr = "";
                if (IsConfig)
                {
                    if (m_device is IBts)
                    {
                        cfgStr = "ConfigHbs";
                    }
                    else if (m_device is ICpeDirect)
                    {
                        cfgStr = "ConfigDirect";
                    }
                    else
                    {
                        cfgStr = "ConfigHsu";
                    }

                }
                else
                {
                    cfgStr = "Activation";
                }
                
                return this.GetType() + cfgStr; 
            }
        }

        /// <summary>
        /// Detaches from the device before clearing the reference; afterwards Model and Device
        /// return null.
        /// </summary>
        public virtual void Dispose()
        {
            RemoveEvents();
            m_device = null;
        }
        #region IDataErrorInfo implementation

        /// <summary>
        /// Base pages report no errors; derived pages override both members.
        /// </summary>
        public virtual string Error
        {
            get { return string.Empty; }
        }

        public virtual string this[string columnName]
        {
            get { return string.Empty; }
        }
        #endregion

    }

}
