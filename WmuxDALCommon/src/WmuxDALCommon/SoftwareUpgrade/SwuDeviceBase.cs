/*
 * Base class for a device taking part in a software upgrade. It stores the connection settings
 * passed to the constructor and exposes inventory, status and progress as properties that raise
 * change notifications when set. A status change also recomputes DescriptionStatus through
 * SwuSnmpBasedDeviceBaseHelper, and UpdateStatus and RestartProgress move Status to or from Ready
 * by fixed rules. Subclasses supply the device work through the abstract methods and signal
 * completion through the protected Invoke helpers, which set IsInitialized or clear IsInProcess
 * before raising the matching event with the device as its argument.
 */
using System;
using System.Collections.Generic;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Helpers;
using LogoFX.Core;
using LogoFX.Async;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public abstract class SwuDeviceBase : DeviceBase, IDeviceForSwu
    {
		/// <summary>
		/// Fallback community used by ToString when neither OriginalCommunity nor m_community holds
		/// a value.
		/// </summary>
		protected const string DEFAULT_RO_COMMUNITY = "public";
        public const int MAX_NUM_OF_RETRIES = 3;

        public event Action<IDeviceForSwu> FinishInitialization;
        public event Action<IDeviceForSwu> FinishInitForPeriodicLogging;
        public event Action<IDeviceForSwu> FinishKpiProcess;
        public event Action<IDeviceForSwu> FinishDueToConnectivityProblem;

        protected int m_progress;
        protected bool m_isValid;
        protected bool m_isInProcess;
        protected string m_ipAddress;
        protected string m_community;
        protected string _snmpUserName;
        protected string _snmpPassword;
        protected string m_siteName;
        protected string m_siteLocation;
        protected string m_release;
        protected string m_macAddress;
        protected SwuStatus m_status;
        private string _details;
        private bool _inDirectSupported;

	    public virtual bool IsValid
	    {
	        get { return m_isValid; }
	    }

	    public string IpAddress
        {
            get {return m_ipAddress;}
            set {
				m_ipAddress = value;
				NotifyOfPropertyChange(()=>IpAddress);
			}
        }

        public string ManagerIp { get; set; }
        public string OriginalIp { get; set; }
        public string OriginalCommunity { get; set; }

        public string Details
        {
            get { return _details; }
            set
            {
                _details = value;
                NotifyOfPropertyChange(() => Details);
            }
        }

        public string SiteName
        {
            get {return m_siteName;}
            set 
            {
				// An empty string is ignored, so the current site name is kept; a null value
				// throws at the Equals call instead of being stored.
				if (!value.Equals(""))
				{
					m_siteName = value;
					NotifyOfPropertyChange(()=>SiteName);
				}
            }
        }

        public string SiteLocation
        {
            get {return m_siteLocation;}
            set 
            {
                m_siteLocation = value;
                NotifyOfPropertyChange(()=>SiteLocation);
            }
        }

        public string Release
        {
            get {return m_release;}
            set {
				m_release = value;
				NotifyOfPropertyChange(()=>Release);
			}
        }

        public string MacAddress
        {
            get {return m_macAddress;}
            set {
				m_macAddress = value;
				NotifyOfPropertyChange(()=>MacAddress);
			}
        }

        public GlobalConsts.eOduSetModes OduSetMode { get; protected set; }

        public SwuStatus Status
        {
            get {return m_status;}
            set
            {
                m_status = value;
                // The helper gets the previous DescriptionStatus together with the new status, and
                // both properties are notified afterwards; setting DescriptionStatus directly
                // raises no notification.
                DescriptionStatus = SwuSnmpBasedDeviceBaseHelper.GenerateDeviceDescription(m_status, DescriptionStatus);
                NotifyOfPropertyChange(() => Status);
                NotifyOfPropertyChange(() => DescriptionStatus);
            }
        }

        public string DescriptionStatus { get; set; }

        public int Progress
        {
            get { return m_progress; }
            set
            {
                m_progress = value;
                NotifyOfPropertyChange(() => Progress);
            }
        }

        public bool IsInProcess
        {
            get {return m_isInProcess;}
            set 
            {
                m_isInProcess = value;
                NotifyOfPropertyChange(() => IsInProcess);
            }
        }

        public bool IsFlaggedToUpgrade { get; set; }
        

        public bool UlcInDirectSupported
        {
            get { return false; }
        }

        public bool InDirectSupported
        {
            get { return _inDirectSupported; }
            set 
            { 
                _inDirectSupported = value; 
                NotifyOfPropertyChange(() => InDirectSupported);
            }
        }

	    public Dictionary<SwFeature, ISwFeatureLogic> SwCapabilitiesFeatures { get; protected set; }

        public bool IsInitialized { get; set; }

        public bool TwoStepResetSupported
        {
            get
            {
                // False when there is no capability dictionary or no TwoStepReset entry. Otherwise
                // it is true only when the entry is a SwFeatureLogic whose IsExist is true and
                // whose IsCapabilitySupported is false.
                return (SwCapabilitiesFeatures == null || !SwCapabilitiesFeatures.ContainsKey(SwFeature.TwoStepReset))
                    ? false
                    : IsFeatureSupportedWithFalse(SwCapabilitiesFeatures[SwFeature.TwoStepReset]);
            }
        }

        #region Constructor/s

        /// <summary>
        /// Starts the device as valid and not flagged for upgrade, with an unknown project type, an
        /// empty request queue and session id "0". The credentials are stored as given.
        /// </summary>
        protected SwuDeviceBase(IBLService snmpService, string ipAddress, string community, string snmpUserName, string snmpPassword) :
            base(snmpService)
        {
            m_isValid = true;
	        m_ipAddress = ipAddress;
			m_community = community;

            _snmpUserName = snmpUserName;
            _snmpPassword = snmpPassword;

            m_projectType = GlobalConsts.eProjectType.Unknown;
			m_requestQueue = new Queue<RequestItem>();
            SessionId = "0";

            IsFlaggedToUpgrade = false;
        }

        #endregion

		public override string ToString()
		{
		    // Original values take priority when non-empty. The ip is OriginalIp unless it is null
		    // or "". The community is OriginalCommunity, then m_community, then "public"; for
		    // example, OriginalCommunity "" with m_community null gives "public". The result joins
		    // ip, community, user name and password with commas.
		    var ip = OriginalIp != null && !OriginalIp.Equals("") ? OriginalIp : IpAddress;
		    var community = OriginalCommunity == null || OriginalCommunity.Equals("") ?
		        m_community ?? DEFAULT_RO_COMMUNITY : OriginalCommunity;
		    return String.Format("{0},{1},{2},{3}",
										ip,
                                        community,
										_snmpUserName,
										_snmpPassword);
		}

        #region IDevice Methods

        public virtual void InitWithCapabililites(Dictionary<SwFeature, ISwFeatureLogic> swCapabilitiesFeatures)
        {
        }

        public virtual void InitForKpi()
        {
        }

        public virtual void UpdateStatus(GlobalConsts.eProjectType projectType)
        {
            // Only Ready and SoftwareNotSupported are switched. A Ready device becomes
            // SoftwareNotSupported when its project type differs from the argument, and a
            // SoftwareNotSupported device returns to Ready when they match; any other status is
            // left as it is.
            if (ProjectType != projectType && Status == SwuStatus.Ready)
                Status = SwuStatus.SoftwareNotSupported;

            if (ProjectType == projectType && Status == SwuStatus.SoftwareNotSupported)
                Status = SwuStatus.Ready;
        }

        #endregion IDevice Methods
        
        public IProductDataMp Product
        {
            // Null when m_productObj is not an IProductDataMp, because of the as cast.
            get { return m_productObj as IProductDataMp; }
        }

        public virtual void RestartProgress()
        {
            // Progress always goes back to 0, but Status is reset to Ready only when it is none of
            // the eight statuses listed; for example, a device in UpgradingEnded keeps that
            // status.
            Progress = 0;
            if (Status != SwuStatus.Active && Status != SwuStatus.ConfirmedMngrReboot && Status != SwuStatus.ConfirmedDeviceReboot &&
                Status != SwuStatus.SoftwareNotSupported && Status != SwuStatus.WaitingMngrConfirmation &&
                Status != SwuStatus.UpgradeConflictOccured && Status != SwuStatus.UpgradingEnded &&
                Status != SwuStatus.UpgradeNotNeeded)
            {
                Status = SwuStatus.Ready;
            }
        }

        protected virtual void OnFinishInitialization(EventArgs e)
        {
            // The event is copied to a local before the null check so that an unsubscribe between
            // the check and the call cannot leave it null. The EventArgs parameter is not passed
            // on; handlers receive the device itself.
            var handler = FinishInitialization;
            if (handler != null)
            {
                handler(this);
            }
        }

        protected virtual void OnFinishInitForPeriodicLogging(EventArgs e)
        {
            var handler = FinishInitForPeriodicLogging;
            if (handler != null)
            {
                handler(this);
            }
        }

        public virtual void OnFinishKpiProcess()
        {
            var handler = FinishKpiProcess;
            if (handler != null)
            {
                handler(this);
            }
        }

        protected virtual void OnFinishFinishConnectivityProblem(EventArgs e)
        {
            var handler = FinishDueToConnectivityProblem;
            if (handler != null)
            {
                handler(this);
            }
        }

        protected void InvokeFinishInitialization()
        {
            // IsInitialized is set before the event is raised, so handlers already see the device
            // as initialized.
            IsInitialized = true;
            OnFinishInitialization(EventArgs.Empty);
        }
        protected void InvokeFinishInitForPeriodicLogging()
        {
            // IsInProcess is cleared before the event, so handlers see the device as no longer in
            // process; the connectivity helper below does the same.
            IsInProcess = false;
            OnFinishInitForPeriodicLogging(EventArgs.Empty);
        }
        protected virtual void InvokeFinishConnectivityProblem(MessageBaseEventArgs e)
        {
            // The message argument is not used; only EventArgs.Empty is passed to
            // OnFinishFinishConnectivityProblem, and handlers get just the device.
            IsInProcess = false;
            OnFinishFinishConnectivityProblem(EventArgs.Empty);
        }
        /// <summary>
        /// Hooks each subclass must supply; none of them is called from this class.
        /// </summary>
        protected abstract void UpdateInventoryValues();
        protected abstract void UpdateLinksConfig();
        protected abstract void UpdateLinks();
        protected abstract void UpdateRemoteIpAddres();
        public abstract void Init();
        public abstract void FileUploaded(string fileName);
        public abstract void SetReset();
        public abstract void Dispose();

        private bool IsFeatureSupportedWithFalse(ISwFeatureLogic featureToCheck)
        {
            // Uses as, so an ISwFeatureLogic that is not a SwFeatureLogic counts as false here.
            var feature = featureToCheck as SwFeatureLogic;
            return feature != null && feature.IsExist() && !feature.IsCapabilitySupported();
        }
    }
}
