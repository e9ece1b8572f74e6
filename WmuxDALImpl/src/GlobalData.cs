/*
 * Keeps device settings and status values in a LogoFX Model, and most setters raise a
 * property-change notification after storing the value. Only properties marked DataMember take
 * part in data contract serialization, and the KnownType attributes name enum types the serializer
 * may meet. Internal setters limit some values, such as the change counter and the DFS state, to
 * code in this assembly. Clone builds a new object through those same setters, so each copied
 * value raises its notification on the new instance. GlobalDataBts adds BTS-only values and a
 * Clone of its own that copies them as well.
 */
using WmuxDALIntefaces;
using System.Runtime.Serialization;
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALImpl
{
    /// <summary>
    /// common members of BTS and HSU
    /// </summary>
    [DataContract(Name = "GlobalData", Namespace = "")]
    [KnownType(typeof(GlobalConsts.TelnetSupportState))]
    [KnownType(typeof(GlobalConsts.eWISupportState))]
    [KnownType(typeof(GlobalConsts.SnmpMode))]
    [KnownType(typeof(GlobalConsts.AuthenticationMode))]
    [KnownType(typeof(GlobalConsts.StrictHttpsSupportStates))]
    public class CGlobalData :Model, IGlobalData
    {
        /// <summary>
        /// The ChangesCounter setter compares against this field, so writing an equal value neither
        /// marks a change nor notifies.
        /// </summary>
        private int _changesCounter;
        private GlobalConsts.BuzzerMode _buzzerMode;
        private bool     _isDfsOn;
        private GlobalConsts.eDFSType _dfsType;
        /// <summary>
        /// Created on the first read of SpectrumRangeFreq and never replaced, because that property
        /// has no setter.
        /// </summary>
        private SpectrumRange _spectrumRangeFreq;

        private int _batteryShutdownTimeLeft;
        private int _shutdownTimerUserConfig;
        private int _temperature;        
        private bool _bandMismatchInSector = false;
        private int _powerConsumption;
        private SingleHsuMode _singleHsuMode;
        private GlobalConsts.TelnetSupportState _telnetState;
        private GlobalConsts.eWISupportState _webState;
        /// <summary>
        /// Starts at V3 through this initializer, and a new instance keeps V3 until SecutityModel
        /// is set.
        /// </summary>
        private GlobalConsts.SnmpMode _securityModel = GlobalConsts.SnmpMode.V3;
        private GlobalConsts.SshProtocol _sshProtocol;
        private GlobalConsts.AuthenticationMode _authenticationMode;
        private bool _isSiteSurveyActive;

        private GlobalConsts.StrictHttpsSupportStates _strictHttpsState;

        /// <summary>
        /// Temperature and PowerConsumption start at int.MaxValue instead of 0. Neither Clone
        /// copies them, so a clone also reads int.MaxValue until each one is set.
        /// </summary>
        public CGlobalData()
            : base()
        {
            _temperature = int.MaxValue;
            _powerConsumption = int.MaxValue;
            SshProtocol = GlobalConsts.SshProtocol.V1AndV2;
            StrictHttpsState = GlobalConsts.StrictHttpsSupportStates.DISABLED;
        }

        public int ChangesCounter
        {
            get { return _changesCounter; }

            internal set
            {
                // Acts only on a real change: setting 5 when the counter already holds 5 does
                // nothing, while going from 4 to 5 raises the flag and then notifies.
                if (_changesCounter != value)
                {
                    IsChangesCounterChanged = true;
                    _changesCounter = value;
                    OnPropertyChanged(() => ChangesCounter);
                }
            }
        }

        /// <summary>
        /// Only the ChangesCounter setter sets this, and nothing here clears it, so once true it
        /// stays true until other code in the assembly resets it.
        /// </summary>
        internal bool IsChangesCounterChanged { get; set; }

        [DataMember]
        public string SysLogIpAddress { get; set; }

        /// <summary>
        /// Like every notifying setter except ChangesCounter, this one stores the value and
        /// notifies even when the value has not changed.
        /// </summary>
        public GlobalConsts.BuzzerMode BuzzerMode
        {
            get { return _buzzerMode; }
            set
            {
                _buzzerMode = value;
                OnPropertyChanged(() => BuzzerMode);
            }
        }

        [DataMember]
        public GlobalConsts.TelnetSupportState TelnetProtocolState
        {
            get { return _telnetState; }
            set 
            {
                _telnetState = value; 
                OnPropertyChanged(() => TelnetProtocolState); 
            }
        }

        [DataMember]
        public GlobalConsts.eWISupportState WebProtocolState 
        {
            get{ return _webState;}
            set
            {
                _webState = value;
                OnPropertyChanged(() => WebProtocolState);
            }
        }

        
        public GlobalConsts.SshProtocol SshProtocol
        {
            get { return _sshProtocol; }
            set
            {
                _sshProtocol = value;
                OnPropertyChanged(() => SshProtocol);
            }
        }

        public GlobalConsts.StrictHttpsSupportStates StrictHttpsState
        {
            get { return _strictHttpsState; }
            set
            {
               _strictHttpsState = value;
               OnPropertyChanged(() => StrictHttpsState);
               
            }
        }

        public bool IsDFSOn
        {
            get { return _isDfsOn; }
            internal set
            {
                _isDfsOn = value;
                OnPropertyChanged(() => IsDFSOn);
            }
        }

        /// <summary>
        /// Resets only the DFS flag. DfsType and all other values keep what they hold.
        /// </summary>
        public void ClearGlobalData()
        {
            IsDFSOn = false;
        }

        public GlobalConsts.eDFSType DfsType
        {
            get
            {
                return _dfsType;
            }
            internal set
            {
                _dfsType = value;
                OnPropertyChanged(() => DfsType);
            }
        }

        public SpectrumRange SpectrumRangeFreq
        {
            // The null-coalescing assignment creates one SpectrumRange on the first get and
            // returns that same instance on later gets. Clone skips it, so a clone gets its own
            // new range when first read.
            get { return _spectrumRangeFreq ?? (_spectrumRangeFreq = new SpectrumRange()); }
        }

        /// <summary>
        /// An auto-property with an internal setter and no change notification, as are
        /// CurrentTypeState, MonitorChangesCounter, IsSiteSurveySupported and BsaOperationMode.
        /// </summary>
        public GlobalConsts.eOduSetModes OduSetMode { get; internal set; }

        public DeviceTypeState CurrentTypeState { get; internal set; }


        /// <summary>
        /// As a DataMember with no Name argument, it is serialized under the property name as
        /// written, so renaming the property changes the serialized member name.
        /// </summary>
        [DataMember]
        public GlobalConsts.SnmpMode SecutityModel
        {
            get { return _securityModel; }
            set 
            { 
                _securityModel = value;
                OnPropertyChanged(() => SecutityModel);
            }
        }
        [DataMember]
        public GlobalConsts.AuthenticationMode AuthenticationMode
        {
            get { return _authenticationMode; }
            set
            {
                _authenticationMode = value;
                OnPropertyChanged(() => AuthenticationMode);
            }
        }
        public int BatteryShutdownTimeLeft
        {
            get { return _batteryShutdownTimeLeft; }
            set
            {
                _batteryShutdownTimeLeft = value;
                OnPropertyChanged(() => BatteryShutdownTimeLeft);
            }
        }

        public int ShutdownTimerUserConfig
        {
            get { return _shutdownTimerUserConfig; }
            set
            {
                _shutdownTimerUserConfig = value;
                OnPropertyChanged(() => ShutdownTimerUserConfig);
            }
        }

        public int Temperature
        {
            get { return _temperature; }
            set
            {
                _temperature = value;
                NotifyOfPropertyChange(() => Temperature);
            }
        }

        public int MonitorChangesCounter { get; internal set; }

        public int PowerConsumption
        {
            get { return _powerConsumption; }
            set
            {
                _powerConsumption = value;
                NotifyOfPropertyChange(() => PowerConsumption);
            }
        }

        public bool BandMismatchInSector
        {
            get { return _bandMismatchInSector; }
            set
            {
                _bandMismatchInSector = value;
                OnPropertyChanged(() => BandMismatchInSector);
            }
        }

        public SingleHsuMode SingleHsuMode
        {
            get { return _singleHsuMode; }
            set 
            {
                _singleHsuMode = value;
                OnPropertyChanged(()=>SingleHsuMode);
            }
        }

        public bool IsSiteSurveyActive
        {
            get { return _isSiteSurveyActive; }
            set 
            { 
                _isSiteSurveyActive = value;
                NotifyOfPropertyChange(() => IsSiteSurveyActive);
            }
        }

        public bool IsSiteSurveySupported { get; internal set; }

        public BsaOperationModes BsaOperationMode { get; internal set; }

        /// <summary>
        /// Copies fourteen values. Battery time, shutdown timer, temperature, power consumption,
        /// band mismatch, single HSU mode, CurrentTypeState, MonitorChangesCounter,
        /// BsaOperationMode and the spectrum range are not copied and keep the defaults of a new
        /// CGlobalData.
        /// </summary>
        public IGlobalData Clone()
        {
            // The new object's counter starts at 0 and goes through the ChangesCounter setter.
            // Copying a counter of 7 therefore sets IsChangesCounterChanged to true on the clone,
            // while a counter of 0 leaves it false.
            return new CGlobalData()
            {
                ChangesCounter = ChangesCounter,
                BuzzerMode = BuzzerMode,
                TelnetProtocolState = TelnetProtocolState,
                WebProtocolState = WebProtocolState,
                IsDFSOn = IsDFSOn,
                DfsType = DfsType,
                OduSetMode = OduSetMode,
                SecutityModel = SecutityModel,
                SshProtocol = SshProtocol,
                IsSiteSurveyActive = IsSiteSurveyActive,

                IsSiteSurveySupported = IsSiteSurveySupported,
                SysLogIpAddress = SysLogIpAddress,
                AuthenticationMode = AuthenticationMode,
                StrictHttpsState = StrictHttpsState
            };
        }
    }

    /// <summary>
    /// Adds BTS-only values. Of these, only DelaySensitivity, Gen4BackwardsCompatibilityState and
    /// SecuritySyncType are DataMembers, and they are serialized along with the inherited
    /// DataMembers.
    /// </summary>
    [DataContract(Name = "GlobalDataBts", Namespace = "")]
    [KnownType(typeof(GlobalConsts.DelaySensitivities))]
    [KnownType(typeof(GlobalConsts.SecuritySyncTypes))]
    public class GlobalDataBts : CGlobalData, IGlobalDataBts
    {
        /// <summary>
        /// These initializers set DelaySensitivity to Normal and SecuritySyncType to AUTOMATIC
        /// before any constructor body runs.
        /// </summary>
        private GlobalConsts.DelaySensitivities _delaySensitivity = GlobalConsts.DelaySensitivities.Normal;
        private int _ucbpSharingPercentage;
        private int _minCsLength;
        private GlobalConsts.SecuritySyncTypes _securitySyncType = GlobalConsts.SecuritySyncTypes.AUTOMATIC;

        public GlobalDataBts() : base()
        {
            // Writes AUTOMATIC again, which the field already holds. Going through the setter
            // raises a SecuritySyncType notification on the new instance.
            SecuritySyncType = GlobalConsts.SecuritySyncTypes.AUTOMATIC;
        }

        /// <summary>
        /// MobilityMaxDistance, RemoteTrapMode and UserAuthenticationRadiusEnabled are plain
        /// auto-properties and raise no notification when set.
        /// </summary>
        public int MobilityMaxDistance { get; set; }

        public bool RemoteTrapMode { get; set; }

        [DataMember]
        public GlobalConsts.DelaySensitivities DelaySensitivity
        {
            get { return _delaySensitivity; }
            set 
            { 
                _delaySensitivity = value;
                OnPropertyChanged(()=>DelaySensitivity);
            }
        }

        public int SharingPercentage
        {
            get { return _ucbpSharingPercentage; }
            set
            {
                _ucbpSharingPercentage = value;
                OnPropertyChanged(()=>SharingPercentage);
            }
        }

        public int MinCSLength
        {
            get { return _minCsLength; }
            set
            {
                _minCsLength = value;
                OnPropertyChanged(()=>MinCSLength);
            }
        }

        [DataMember]
        public bool Gen4BackwardsCompatibilityState { get; set; }

        public bool UserAuthenticationRadiusEnabled { get; set; }

        [DataMember]
        public GlobalConsts.SecuritySyncTypes SecuritySyncType
        {
            get { return _securitySyncType; }
            set
            { 
                _securitySyncType = value;
                OnPropertyChanged(()=>SecuritySyncType);
            }
        }

        /// <summary>
        /// Hides the base Clone with new, so a call made through a CGlobalData or IGlobalData
        /// reference runs the base version and returns a CGlobalData without the BTS fields.
        /// IsSiteSurveyActive and IsSiteSurveySupported are copied here, as in the base
        /// Clone.
        /// </summary>
        public new IGlobalDataBts Clone()
        {
            // Copies the same fourteen base values as the base Clone plus all eight BTS values, so
            // the same base values stay at their defaults. A property added to either class is
            // copied only once it is listed in each Clone that should carry it.
            return new GlobalDataBts()
            {
                ChangesCounter = ChangesCounter,
                BuzzerMode = BuzzerMode,
                TelnetProtocolState = TelnetProtocolState,
                WebProtocolState = WebProtocolState,
                IsDFSOn = IsDFSOn,
                DfsType = DfsType,
                OduSetMode = OduSetMode,
                IsSiteSurveyActive = IsSiteSurveyActive,
                IsSiteSurveySupported = IsSiteSurveySupported,
                MobilityMaxDistance = MobilityMaxDistance,
                DelaySensitivity = DelaySensitivity,
                SharingPercentage = SharingPercentage,
                MinCSLength = MinCSLength,
                SecutityModel = SecutityModel,
                SshProtocol = SshProtocol,
                RemoteTrapMode = RemoteTrapMode,
                Gen4BackwardsCompatibilityState = Gen4BackwardsCompatibilityState,
                SysLogIpAddress = SysLogIpAddress,
                UserAuthenticationRadiusEnabled = UserAuthenticationRadiusEnabled,
                AuthenticationMode = AuthenticationMode,
                SecuritySyncType = SecuritySyncType,
                StrictHttpsState = StrictHttpsState
            };
        }
    }
}
