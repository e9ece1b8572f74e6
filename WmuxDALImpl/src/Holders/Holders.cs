/*
 * Holds BTS configuration objects as observable models, where property setters raise change
 * notifications. The automatic realignment settings convert to and from a fixed five-field
 * comma-separated text form: UpdateData(string) parses text in, and ToString writes it out. The
 * sync service settings hold two state values, a reference clock and its option list. The VLAN
 * configuration is a list of per-port records, and each port can be filled from a raw untag
 * bitmap. Every class here has a Clone that builds a new instance. All CVlanPort instances share
 * one static dictionary that maps each VLAN field to two MIB attribute names, built the first time
 * a port is constructed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxCommonCS;
using LogoFX.Data;
using WmuxDALIntefaces;
using System.Runtime.Serialization;
using System.Windows;
using WmuxDALCommon;

namespace WmuxDALImpl.Holders
{
    /// <summary>
    /// Represents the automatic re-alignment configuration for a BTS.
    /// </summary>
    internal class AutomaticRealignmentConfig : Model, IAutomaticRealignmentConfig
    {
        #region Members and Properties

        /// <summary>
        /// Difine the seperator character.
        /// </summary>
        const char DELIMETER = ',';

        /// <summary>
        /// Represents the enabled data representation for configuration handler.
        /// </summary>
        const int ENABLED = 2;

        /// <summary>
        /// Represents the disabled data representation for configuration handler.
        /// </summary>
        const int DISABLED = 1;

        /// <summary>
        /// Holds whether the ul threshold for immediate realignment is enabled.
        /// </summary>
        private bool _immediateLimitUlEnabled;
        /// <summary>
        /// Holds whether the dl threshold for immediate realignment is enabled.
        /// </summary>
        private bool _immediateLimitDlEnabled;
        /// <summary>
        /// Holds whether the agg threshold for immediate realignment is enabled.
        /// </summary>
        private bool _immediateLimitAggEnabled;
        /// <summary>
        /// Holds the ul threshold for immediate realignment.
        /// </summary>
        private int _immediateLimitUl;
        /// <summary>
        /// Holds the dl threshold for immediate realignment.
        /// </summary>
        private int _immediateLimitDl;
        /// <summary>
        /// Holds the agg threshold for immediate realignment.
        /// </summary>
        private int _immediateLimitAgg;
        /// <summary>
        /// Holds the threshold time frame for immediate realignment.
        /// </summary>
        private int _immediateTimeFrame;
        /// <summary>
        /// Holds the re-alignment mode for the BTS.
        /// </summary>
        private ReAlignmentModes _reAlignmentMode;
        /// <summary>
        /// Re-alignment mode for the BTS.
        /// </summary>
        public ReAlignmentModes ReAlignmentMode
        {
            get
            {
                return _reAlignmentMode;
            }
            set
            {
                _reAlignmentMode = value;
                // The notification is raised on every set, even when the new value equals the old
                // one.
                NotifyOfPropertyChange(() => ReAlignmentMode);
            }
        }
        public bool ImmediateLimitUlEnabled
        {
            get
            {
                return _immediateLimitUlEnabled;
            }
            set
            {
                _immediateLimitUlEnabled = value;
                NotifyOfPropertyChange(() => ImmediateLimitUlEnabled);
            }
        }
        public bool ImmediateLimitDlEnabled
        {
            get
            {
                return _immediateLimitDlEnabled;
            }
            set
            {
                _immediateLimitDlEnabled = value;
                NotifyOfPropertyChange(() => ImmediateLimitDlEnabled);
            }
        }
        public bool ImmediateLimitAggEnabled
        {
            get
            {
                return _immediateLimitAggEnabled;
            }
            set
            {
                _immediateLimitAggEnabled = value;
                NotifyOfPropertyChange(() => ImmediateLimitAggEnabled);
            }
        }
        public int ImmediateLimitUl
        {
            get
            {
                return _immediateLimitUl;
            }
            set
            {
                _immediateLimitUl = value;
                NotifyOfPropertyChange(() => ImmediateLimitUl);
            }
        }
        public int ImmediateLimitDl
        {
            get
            {
                return _immediateLimitDl;
            }
            set
            {
                _immediateLimitDl = value;
                NotifyOfPropertyChange(() => ImmediateLimitDl);
            }
        }
        public int ImmediateLimitAgg
        {
            get
            {
                return _immediateLimitAgg;
            }
            set
            {
                _immediateLimitAgg = value;
                NotifyOfPropertyChange(() => ImmediateLimitAgg);
            }
        }
        public int ImmediateTimeFrame
        {
            get
            {
                return _immediateTimeFrame;
            }
            set
            {
                _immediateTimeFrame = value;
                NotifyOfPropertyChange(() => ImmediateTimeFrame);
            }
        }
        #endregion

        /// <summary>
        /// A new instance starts with every threshold at 0, every enabled flag false and the mode
        /// at the enum's zero value.
        /// </summary>
        public AutomaticRealignmentConfig() { }

        public IAutomaticRealignmentConfig Clone()
        {
            // Every copied member is an enum, int or bool, so the clone shares no state with this
            // instance.
            return new AutomaticRealignmentConfig
            {
                ReAlignmentMode = this.ReAlignmentMode,
                ImmediateLimitUl = this.ImmediateLimitUl,
                ImmediateLimitDl = this.ImmediateLimitDl,
                ImmediateLimitAgg = this.ImmediateLimitAgg,
                ImmediateTimeFrame = this.ImmediateTimeFrame,
                ImmediateLimitUlEnabled = this.ImmediateLimitUlEnabled,
                ImmediateLimitDlEnabled = this.ImmediateLimitDlEnabled,
                ImmediateLimitAggEnabled = this.ImmediateLimitAggEnabled
            };
        }

        public override string ToString()
        {
            var sb = new StringBuilder();
            // Produces the same field order that UpdateData(string) reads, with a trailing
            // delimiter. The first field is 2 only for AUTO_IMMEDIATE and 1 for any other mode.
            // For example, AUTO_IMMEDIATE with UL enabled at 50, DL disabled holding 30, AGG
            // enabled at 10 and time frame 5 gives "2,50,0,10,5,".
            sb.Append(ReAlignmentMode == ReAlignmentModes.AUTO_IMMEDIATE ? ENABLED : DISABLED).Append(DELIMETER);
            // A disabled threshold is written as 0 whatever value is stored. UpdateData(string)
            // then reads that 0 back as disabled, so the stored value is lost on a round trip.
            sb.Append(ImmediateLimitUlEnabled ? ImmediateLimitUl : 0).Append(DELIMETER);
            sb.Append(ImmediateLimitDlEnabled ? ImmediateLimitDl : 0).Append(DELIMETER);
            sb.Append(ImmediateLimitAggEnabled ? ImmediateLimitAgg : 0).Append(DELIMETER);
            sb.Append(ImmediateTimeFrame).Append(DELIMETER);
            return sb.ToString();
        }

        /// <summary>
        /// Update the configuration handler data with string csv configuration data.
        /// Syntax: fixed as follows:
        /// AR-Mode (1-OFF, 2-ON),UL (0 or threshold),DL (0 or threshold),AGG (0 or threshold),TIME (default 0)
        /// </summary>
        /// <param name="dataStringCsv">Data as comma seperated.</param>
        internal void UpdateData(string dataStringCsv)
        {
            int val;
            // Null or empty input is replaced by a default string: mode 1, all thresholds 0 and
            // time frame 0. Parsing that default leaves every threshold disabled.
            if (String.IsNullOrEmpty(dataStringCsv))
            {
                dataStringCsv = "1,0,0,0,0,";
            }
            List<int> dataList = new List<int>();
            // Splitting "1,0,0,0,0," yields six tokens, and the last one is empty.
            List<string> tokens = dataStringCsv.Split(DELIMETER).ToList<string>();
            // For a delimiter at the end case, remove last empty.
            if (dataStringCsv.EndsWith(DELIMETER.ToString()))
            {
                // Removing the trailing empty token leaves the five numbers. Without this step,
                // TryParse would fail on the empty token and the whole string would be rejected.
                // Only one trailing empty token is removed, so "1,0,0,0,0,," is still invalid.
                tokens.RemoveAt(tokens.Count - 1);
            }

            bool isValid = true;
            // A single token that is not an integer marks the whole input invalid, even if five
            // good numbers are present. Int32.TryParse with default settings accepts surrounding
            // whitespace and a leading sign.
            tokens.ForEach(
                a => {
                    if (Int32.TryParse(a, out val))
                    {
                        dataList.Add(val);
                    }
                    else
                    {
                        isValid = false;
                    }
                });

            // At least five integers are required. Tokens beyond the fifth are parsed but ignored.
            // On rejection, the error is logged and every property keeps its previous value, so no
            // partial update happens.
            if (dataList.Count < 5 || !isValid)
            {
                ErrorLogger.AddToLog("ERROR: AutomaticRealignmentConfig - invalid data received ({0}).", dataStringCsv);
                return;
            }

            // The first number is cast straight to ReAlignmentModes with no range check, so its
            // numeric value must match an enum member. Note that ToString writes 2 or 1 here, not
            // the enum value.
            ReAlignmentMode = (ReAlignmentModes)dataList[0];
            ImmediateLimitUl = dataList[1];
            ImmediateLimitDl = dataList[2];
            ImmediateLimitAgg = dataList[3];
            ImmediateTimeFrame = dataList[4];

            // Enabled flags are derived from the thresholds, not read from the text. A positive
            // value enables, and 0 or a negative value disables. For example, "2,50,0,10,5," gives
            // UL enabled, DL disabled and AGG enabled.
            ImmediateLimitUlEnabled = ImmediateLimitUl > 0;
            ImmediateLimitDlEnabled = ImmediateLimitDl > 0;
            ImmediateLimitAggEnabled = ImmediateLimitAgg > 0;
        }

        /// <summary>
        /// Update a new data.
        /// </summary>
        public void UpdateData(IAutomaticRealignmentConfig data)
        {
            // Unlike the string overload, this copies the enabled flags verbatim instead of
            // deriving them. A disabled threshold can therefore keep a nonzero value. The argument
            // must not be null.
            ReAlignmentMode = data.ReAlignmentMode;
            ImmediateLimitUlEnabled = data.ImmediateLimitUlEnabled;
            ImmediateLimitDlEnabled = data.ImmediateLimitDlEnabled;
            ImmediateLimitAggEnabled = data.ImmediateLimitAggEnabled;
            ImmediateLimitUl = data.ImmediateLimitUl;
            ImmediateLimitDl = data.ImmediateLimitDl;
            ImmediateLimitAgg = data.ImmediateLimitAgg;
            ImmediateTimeFrame = data.ImmediateTimeFrame;
            // Each setter above has already raised its own notification. This call then signals a
            // change for all properties once every value is in place.
            NotifyOfPropertiesChange();
        }

        /// <summary>
        /// Check if equal to another configuration.
        /// </summary>
        public bool Equals(IAutomaticRealignmentConfig other)
        {
            // Compares all eight members, including the stored values of disabled thresholds. Two
            // configurations whose ToString output is identical can therefore compare unequal. The
            // argument must not be null.
            return
                this.ReAlignmentMode == other.ReAlignmentMode &&
                this.ImmediateLimitUl == other.ImmediateLimitUl &&
                this.ImmediateLimitDl == other.ImmediateLimitDl &&
                this.ImmediateLimitAgg == other.ImmediateLimitAgg &&
                this.ImmediateTimeFrame == other.ImmediateTimeFrame &&
                this.ImmediateLimitUlEnabled == other.ImmediateLimitUlEnabled &&
                this.ImmediateLimitDlEnabled == other.ImmediateLimitDlEnabled &&
                this.ImmediateLimitAggEnabled == other.ImmediateLimitAggEnabled;
        }
    }

    /// <summary>
    /// Config data for sync server.
    /// </summary>
    public class SyncServiceBts : Model, ISyncServiceBts
    {
        #region Event Handling

        /// <summary>
        /// Clone instance.
        /// </summary>
        public ISyncServiceBts Clone()
        {
            // ReferenceClockList is copied by reference, so the clone and this instance share one
            // list and see each other's changes to it.
            return new SyncServiceBts()
            {
                TcState = this.TcState,
                SyncEState = this.SyncEState,
                SsmGenerationEnabled = this.SsmGenerationEnabled,
                ReferenceClock = this.ReferenceClock,
                ReferenceClockList = this.ReferenceClockList,
                IsSupported = this.IsSupported
            };
        }
        #endregion

        #region Public Properties

        public BLConsts.SyncSrvStates TcState {
            get { return _tcState; }
            set { _tcState = value; OnPropertyChanged(() => TcState); }
        }

        public BLConsts.SyncSrvStates SyncEState {
            get { return _syncEState; }
            set {_syncEState = value; OnPropertyChanged(() => SyncEState); }
        }

        /// <summary>
        /// Unlike the other properties of this class, setting this one raises no change
        /// notification.
        /// </summary>
        public bool SsmGenerationEnabled { get; set; }

        public string ReferenceClock {
            get {
                return _referenceClock;
            }
            set {
                _referenceClock = value;
                OnPropertyChanged(() => ReferenceClock);
            }
        }

        /// <summary>
        /// This is null until code in this assembly assigns it, because nothing here initializes
        /// it.
        /// </summary>
        public List<string> ReferenceClockList { get; internal set; }

        public bool IsSupported {
            get { return _isSupported; }
            set { _isSupported = value; OnPropertyChanged(() => IsSupported); }
        }
        #endregion

        #region members

        private bool _isSupported;
        private string _referenceClock;
        private BLConsts.SyncSrvStates _syncEState;
        private BLConsts.SyncSrvStates _tcState;
        #endregion

        /// <summary>
        /// Resets only the two states to the enum's zero value. The reference clock, its list,
        /// SsmGenerationEnabled and IsSupported are left unchanged.
        /// </summary>
        public void Clear()
        {
            TcState = 0;
            SyncEState = 0;
        }
    }

    /// <summary>
    /// Vlan Config.
    /// </summary>
    [DataContract(Name = "VlanConfig", Namespace = "")]
    [KnownType(typeof(Holders.CVlanPort))]
    public class CVlanConfig : Model, IVlanConfig
    {
        /// <summary>
        /// Vlan ports list.
        /// </summary>
        [DataMember]
        public List<IVlanPort> VlanPorts { get; private set; }

        /// <summary>
        /// The KnownType attribute on the class lets the data contract serializer handle CVlanPort
        /// objects stored in this list of IVlanPort. DataContractSerializer does not run this
        /// constructor when deserializing, so the list then comes only from the serialized data.
        /// </summary>
        public CVlanConfig()
        {
            VlanPorts = new List<IVlanPort>();
        }

        /// <summary>
        /// Clone instance.
        /// </summary>
        public IVlanConfig Clone()
        {
            // Each port is cloned through its own Clone, so the new configuration holds new port
            // objects, not references to these ones.
            var clone = new CVlanConfig();
            foreach (var vlan in VlanPorts)
                clone.VlanPorts.Add(vlan.Clone());
            return clone;
        }

        /// <summary>
        /// Empties the existing list in place. The same list object remains, so references to
        /// VlanPorts held elsewhere see it become empty.
        /// </summary>
        public void Clear()
        {
            VlanPorts.Clear();
        }
    }

    /// <summary>
    /// Vlan port.
    /// </summary>
    [DataContract(Name = "VlanPort", Namespace = "")]
    [KnownType(typeof(eVlanMode))]
    [KnownType(typeof(eVlanIngressMode))]
    [KnownType(typeof(eVlanEgressMode))]
    public class CVlanPort : Model, IVlanPort
    {
        #region Methods

        /// <summary>
        /// The shared dictionary is built on the first construction only. Every port's
        /// VlanMibDictionary then points at that same static instance, so a change made to it
        /// through one port is visible in all ports.
        /// </summary>
        public CVlanPort()
        {
            BuildMibDictionary();
            VlanMibDictionary = _vlanMibDictionary;
        }

        /// <summary>
        /// Clone instance.
        /// </summary>
        public IVlanPort Clone()
        {
            // Values are assigned through the property setters, so each raises a notification on
            // the clone. The VlanMode rule also applies: an eUnspecified mode is not stored, and
            // the clone keeps its default mode.
            var retVal = new CVlanPort()
            {
                VlanMode = this._vlanMode,
                ProviderVlanId = this._providerVlanId,
                ProviderVlanPriority = this._providerVlanPriority,
                IngressMode = this._ingressMode,
                EgressMode = this._egressMode,
                TagVlanId = this._tagVlanId,
                TagVlanPriority = this._tagVlanPriority,
                TagVlanFilter1 = this._tagVlanFilter1,
                TagVlanFilter2 = this._tagVlanFilter2,
                TagVlanFilter3 = this._tagVlanFilter3,
                TagVlanFilter4 = this._tagVlanFilter4
            };
            // The untag filter values are copied only when supported. Otherwise the clone keeps
            // false flags and a bitmap of 0. The bitmap is copied as a raw value here, not decoded
            // again.
            if (UntagFilteredSupported)
            {
                retVal.UntagFilteredSupported = UntagFilteredSupported;
                retVal.UntagFiltered1 = this._untagFiltered1;
                retVal.UntagFiltered2 = this._untagFiltered2;
                retVal.UntagFiltered3 = this._untagFiltered3;
                retVal.UntagFiltered4 = this._untagFiltered4;
                retVal.UntagFilteredBitmap = UntagFilteredBitmap;
            }
            // TPID values are copied only when supported. The TPID option list is copied by
            // reference, so both ports share one list.
            if (VlanTpidSupported)
            {
                retVal.VlanTpidSupported = VlanTpidSupported;
                retVal.VlanProviderTpid = VlanProviderTpid;
                retVal.VlanProviderTpidList = VlanProviderTpidList;
            }
            return retVal;
        }

        #endregion

        #region Public Properties
        /// <summary>
        /// This is publicly settable, while the bitmap can be set only inside this assembly, mainly
        /// through UpdateUntagFilteredBitmap.
        /// </summary>
        [DataMember]
        public bool UntagFilteredSupported { get; set; }
        [DataMember]
        public int UntagFilteredBitmap { get; internal set; }

        [DataMember]
        public bool VlanTpidSupported { get; internal set;  }      
        #endregion

        #region Public Properties

        [DataMember]
        public int ProviderVlanId { get { return _providerVlanId; } set { _providerVlanId = value; OnPropertyChanged(() => ProviderVlanId); } }

        [DataMember]
        public int ProviderVlanPriority { get { return _providerVlanPriority; } set { _providerVlanPriority = value; OnPropertyChanged(() => ProviderVlanPriority); } }

        [DataMember]
        public int TagVlanId { get { return _tagVlanId; } set { _tagVlanId = value; OnPropertyChanged(() => TagVlanId); } }

        [DataMember]
        public int TagVlanPriority { get { return _tagVlanPriority; } set { _tagVlanPriority = value; OnPropertyChanged(() => TagVlanPriority); } }

        [DataMember]
        public int TagVlanFilter1 { get { return _tagVlanFilter1; } set { _tagVlanFilter1 = value; OnPropertyChanged(() => TagVlanFilter1); } }

        [DataMember]
        public int TagVlanFilter2 { get { return _tagVlanFilter2; } set { _tagVlanFilter2 = value; OnPropertyChanged(() => TagVlanFilter2); } }

        [DataMember]
        public int TagVlanFilter3{ get { return _tagVlanFilter3; } set { _tagVlanFilter3 = value; OnPropertyChanged(() => TagVlanFilter3); } }

        [DataMember]
        public int TagVlanFilter4 { get { return _tagVlanFilter4; } set { _tagVlanFilter4 = value; OnPropertyChanged(() => TagVlanFilter4); } }

        [DataMember]
        public bool UntagFiltered1 { get { return _untagFiltered1; } set { _untagFiltered1 = value; OnPropertyChanged(() => UntagFiltered1); } }

        [DataMember]
        public bool UntagFiltered2 { get { return _untagFiltered2; } set { _untagFiltered2 = value; OnPropertyChanged(() => UntagFiltered2); } }

        [DataMember]
        public bool UntagFiltered3 { get { return _untagFiltered3; } set { _untagFiltered3 = value; OnPropertyChanged(() => UntagFiltered3); } }

        [DataMember]
        public bool UntagFiltered4 { get { return _untagFiltered4; } set { _untagFiltered4 = value; OnPropertyChanged(() => UntagFiltered4); } }

        [DataMember]
        public eVlanMode VlanMode {
            get {
                return _vlanMode;
            }
            // Assigning eUnspecified is silently ignored. The previous mode stays in place and no
            // notification is raised.
            set {
                // Discard unspecified switching.
                if (value == eVlanMode.eUnspecified)
                    return;

                _vlanMode = value;
                OnPropertyChanged(() => VlanMode);
            } 
        }
        
        [DataMember]
        public eVlanIngressMode IngressMode { get { return _ingressMode; } set { _ingressMode = value; OnPropertyChanged(() => IngressMode); } }

        [DataMember]
        public eVlanEgressMode EgressMode { get { return _egressMode; } set { _egressMode = value; OnPropertyChanged(() => EgressMode); } }

        [DataMember]
        public string VlanProviderTpid { 
            get
            {
                return _vlanProviderTpid;
            }
            set
            {
                _vlanProviderTpid = value;
                NotifyOfPropertyChange(() => VlanProviderTpid);
            }
        }

        [DataMember]
        public List<string> VlanProviderTpidList { get; internal set; }

        #endregion

        #region Members
        /// <summary>
        /// Mib names dictionary.
        /// </summary>
        [DataMember]
        public Dictionary<VlanMibsFields, System.Collections.Generic.List<string>> VlanMibDictionary { get; private set; }

        #endregion

        private int _providerVlanId;
        private int _providerVlanPriority;
        private int _tagVlanId;
        private int _tagVlanPriority;
        private int _tagVlanFilter1;
        private int _tagVlanFilter2;
        private int _tagVlanFilter3;
        private int _tagVlanFilter4;
        private bool _untagFiltered1;
        private bool _untagFiltered2;
        private bool _untagFiltered3;
        private bool _untagFiltered4;
        private string _vlanProviderTpid;
        private eVlanMode _vlanMode;
        private eVlanIngressMode _ingressMode;
        private eVlanEgressMode _egressMode;
        /// <summary>
        /// Vlan Mib names dictionary.
        /// </summary>
        private static Dictionary<VlanMibsFields, List<string>> _vlanMibDictionary;

        /// <summary>
        /// Marks the untag filter as supported, keeps the raw bitmap, and decodes its low four bits
        /// into the four flags, bit 0 to flag 1 through bit 3 to flag 4. For example, 5 (binary
        /// 0101) sets flags 1 and 3 and clears flags 2 and 4. Bits above bit 3 stay in the bitmap
        /// but have no flag.
        /// </summary>
        internal void UpdateUntagFilteredBitmap(int intVal)
        {
            UntagFilteredSupported = true;
            UntagFilteredBitmap = intVal;
            UntagFiltered1 = ((intVal & 0x01) == 1) ? true : false;
            UntagFiltered2 = ((intVal & 0x02) == 2) ? true : false;
            UntagFiltered3 = ((intVal & 0x04) == 4) ? true : false;
            UntagFiltered4 = ((intVal & 0x08) == 8) ? true : false;
        }

        /// <summary>
        /// Builds the vlan mib dictionaries per tables - no indexes for each apply on all ports.
        /// Singleton.
        /// </summary>
        private static void BuildMibDictionary()
        {
            // This is lazy, one-time initialization: later calls find the dictionary already set
            // and do nothing.
            if (_vlanMibDictionary == null)
            {
                // Each field maps to a pair of names: the VlanTbl-prefixed attribute first and the
                // Vlan2-prefixed attribute second. Code reading these lists depends on that order.
                _vlanMibDictionary = new Dictionary<VlanMibsFields, List<string>>() 
                {
                    { VlanMibsFields.MAJOR_MODE,  new List<string>() { MibAttributes.VlanTblMajorMode, MibAttributes.Vlan2TblMajorMode } },
                    { VlanMibsFields.EGRESS_MODE,  new List<string>() { MibAttributes.VlanTblEgressMode, MibAttributes.Vlan2TblEgressMode } },
                    { VlanMibsFields.INGRESS_MODE,  new List<string>() { MibAttributes.VlanTblIngressMode, MibAttributes.Vlan2TblIngressMode } },
                    { VlanMibsFields.TAG,  new List<string>() { MibAttributes.VlanTableTag, MibAttributes.Vlan2TableTag } },
                    { VlanMibsFields.PRIORITY,  new List<string>() { MibAttributes.VlanTabelPriority, MibAttributes.Vlan2TabelPriority } },
                    { VlanMibsFields.FILTER1,  new List<string>() { MibAttributes.VlanTblEgressFilter1, MibAttributes.Vlan2TblEgressFilter1 } },
                    { VlanMibsFields.FILTER2,  new List<string>() { MibAttributes.VlanTblEgressFilter2, MibAttributes.Vlan2TblEgressFilter2 } },
                    { VlanMibsFields.FILTER3,  new List<string>() { MibAttributes.VlanTblEgressFilter3, MibAttributes.Vlan2TblEgressFilter3 } },
                    { VlanMibsFields.FILTER4,  new List<string>() { MibAttributes.VlanTblEgressFilter4, MibAttributes.Vlan2TblEgressFilter4 } },
                    { VlanMibsFields.UNTAG_FILTERED,  new List<string>() { MibAttributes.VlanTblUntagFilteredBitmap, MibAttributes.Vlan2TblUntagFilteredBitmap } },
                    { VlanMibsFields.TPID, new List<string>() { MibAttributes.VlanProviderTPID, MibAttributes.Vlan2ProviderTPID } }
                };
            }
        }
    }    
}
