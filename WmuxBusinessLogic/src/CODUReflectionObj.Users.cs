/*
 * Caches one radio unit's readable settings and exposes them as properties, while most writes go
 * through addDirtyAttribute under a BLConsts.eObjFields key, sometimes with a table index.
 * UpdateObjData pulls each value from the manager (cast to CODUReflectionManager) for the side
 * chosen by m_isLocal and then raises the data-updated notification; until it runs, the cached
 * fields keep their defaults. Many setters store into a separate desired field, so the matching
 * getter keeps returning the last refreshed value until the next UpdateObjData. Other properties
 * read straight through to the manager on every call. The constructor subscribes to the manager's
 * TDMEvaluated event and Dispose unsubscribes it.
 */
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxMVCInterfaces;
using WmuxSnmpMng;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

namespace WmuxBusinessLogic
{
  /// <summary>
  /// Abstract base for one side of a link: derived classes supply the abstract members and may
  /// override BuildRateObj, which here returns null, leaving CurrentRate null after every refresh
  /// unless overridden.
  /// </summary>
  public abstract class CODUReflectionObj : CDeviceReflection
  {
    #region Members
    /// <summary>
    /// Set once Dispose has run its body to the end, so later Dispose calls do nothing.
    /// </summary>
    private bool m_disposed;

    /// <summary>
    /// Refreshed from the manager in UpdateObjData and exposed read-only as BridgeConfigEnabled.
    /// </summary>
    private bool m_bridgeConfigMode;


    // Device parameters related
    protected int m_currentChannelBandwidthValue;

    /// <summary>
    /// Holds the last value written through CurrentChannelBandwidthValue; it is only written here,
    /// and the getter reads m_currentChannelBandwidthValue instead, which only UpdateObjData
    /// changes.
    /// </summary>
    private int m_desiredChannelBandwidthValue;

    /// <summary>
    /// m_desiredRate is set only by the DesiredRate setter; m_currentRate is rebuilt by
    /// BuildRateObj on each refresh and cleared by freeResources on dispose.
    /// </summary>
    private CCBWRateWrapper m_desiredRate;
    private CCBWRateWrapper m_currentRate;

    private int m_minTxPowerValue;
    private int m_TxPowerValue;
    /// <summary>
    /// Local-only value: its setter marks nothing dirty, so the next UpdateObjData overwrites
    /// whatever was assigned.
    /// </summary>
    private int m_TxPowerCurrentValue;
    private bool m_TxPowerEnabled;

    private int m_radioFrameDurationValue;

    private int m_availableTrunks;
    private int m_ARATDMSrvEval;

    private int m_linkDistance;

    private int m_maxEthInfoRateValue;

    private int m_currentAirFrequency;
    /// <summary>
    /// Written by the CurrentAirFrequency setter; the getter keeps returning m_currentAirFrequency
    /// until the next refresh.
    /// </summary>
    private int m_desiredAirFrequency;
    private int m_airFrequencyResolution;

    /// <summary>
    /// Cache for the band plan parsed from the general cookie; returned unchanged when the cookie
    /// entry is not numeric.
    /// </summary>
    private int m_airBandPlan;

    private int m_buzzerAdminState;

    private CProductID.eMismatch m_linkWorkingMode;

    private int m_commonMajorLinkVersion;
    private int m_commonMinorLinkVersion;

    private int m_desiredTrunks;

    private int m_maxEIRP;
    private int m_airMaxFreq;
    private int m_airMinFreq;

    private int m_availableTrunksT1;

    private int m_TDMLineCoding;

    /// <summary>
    /// Assigned from the manager's table in UpdateObjData and null before the first refresh, so
    /// setTxClockValue needs a refresh to have happened before it is called.
    /// </summary>
    private SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> m_TXClockTable;

    private int m_TXClockAvailableState;

    private SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> m_loopbackTable;

    private int m_activeTrunks;

    private string m_sfpProperties;
    private int m_numOfSfpPorts;

    //Braps Data
    private string m_installFreqAndCBWValue;

    /// <summary>
    /// DFS and ACS values refreshed in UpdateObjData; m_dfsType is exposed by DFSType as a plain
    /// cast with no range check.
    /// </summary>
    private int m_dfsType;
    private int m_channelsNumber;
    private bool m_ACSEnabled;
    private bool m_DFSEnabled;

    //Idu Detection Data
    private int m_currentIDUDetectionMode;
    /// <summary>
    /// Written by the IDUDetectionMode setter; the getter reads m_currentIDUDetectionMode, which
    /// only UpdateObjData refreshes.
    /// </summary>
    private int m_desiredIDUDetectionMode;

    //Band Plan
    private int m_subBandNumber;
    /// <summary>
    /// Refreshed by UpdateObjData and also overwritten at once by the SwitchSubBand setter, so a
    /// read right after a write returns the written string.
    /// </summary>
    private string m_switchSubBand;

    /// <summary>
    /// Only UpdateObjData fills this; the LicenseKey setter marks the new key dirty without
    /// touching it.
    /// </summary>
    private string m_licenseKey;

    private int m_maxMir;
    #endregion // Members

    #region Properties
    public abstract bool IsAntennaGainAccepted { get; set; }
    #endregion

    #region Abstract
    /// <summary>
    /// Abstract members implemented by derived classes; several are set-only, so this base class
    /// offers no way to read their values back.
    /// </summary>
    public abstract int GetRateIndexByValue(double p_rateValue);
    //@{ EVO_201
    public abstract bool IsSingleStream { get; }
    public abstract int TotalTxPower { get; }
    public abstract CSpectrumAnalysis SpectrumAnalysis { get; }
    public abstract CSpectrumAnalysis.eSpectrumOperStates SpectrumOperationState { set; }
    public abstract GlobalConsts.eAntennaType AntennaType { set; }
    public abstract GlobalConsts.eAntennaTxMode AntennaTxMode { set; }
    public abstract GlobalConsts.eFrameFillMode FrameFillMode { get; set; }
    public abstract StringBuilder CollectSpectrumData(string p_separator);
    public abstract IQoSDataModel QoSDataModel { get; }
    public abstract bool IduGbeSupported { get; }
    //@} EVO_201

    //@{ EVO_203
    public abstract GlobalConsts.eAntennaConnectionType AntennaConnectionType { set; }
    public abstract GlobalConsts.eWISupportState WiSupportState { set; }
    public abstract BLConsts.ePortConnectionType PortConnectionsConfiguration { get; set; }
    public abstract COduPortVlanConfig OduVlanconfigurations { get; }
    public abstract IVlanMembershipConfig VlanMembershipConfig { get; }
    public abstract int SyncLossThreshold { get; set; }
    //@} EVO_203  

    public abstract List<int> PreferedChannelsList { get; set; }

    public abstract CrcDataHolder CrcData { get; }

    public abstract BLConsts.eCapacityDirection CapacityDirection { get; set; }

    public abstract BLConsts.STdmParameters1000 TdmParamsData { get; }

    #endregion // Abstract

    #region Public
    /// <summary>
    /// Reads and writes use different fields: after setting 40000 the getter still returns the old
    /// value, say 20000, until UpdateObjData reloads m_currentChannelBandwidthValue from the
    /// manager.
    /// </summary>
    public int CurrentChannelBandwidthValue
    {
      get { return m_currentChannelBandwidthValue; }
      set
      {
        m_desiredChannelBandwidthValue = value;
        addDirtyAttribute(BLConsts.eObjFields.CHANNEL_BANDWIDTH_VALUE, m_desiredChannelBandwidthValue);
      }
    }

    /// <summary>
    /// Compares the cached bandwidth divided by 1000 (integer division) with CBWValue, so 20000
    /// finds the item whose CBWValue is 20; First throws InvalidOperationException when nothing
    /// matches, and this getter does not catch it.
    /// </summary>
    public CCBWItemWrapper CurrentChannelBandwidths
    {
      get
      {
        return AvailableChannelBandwidths.First<CCBWItemWrapper>(cbw => (cbw.CBWValue == (m_currentChannelBandwidthValue / 1000)));
      }
    }

    /// <summary>
    /// Pass-through: read from the manager on every call rather than from a cached field, so it
    /// reflects the manager's state even between refreshes.
    /// </summary>
    public GlobalConsts.eCommunityType MasterCommunityType
    {
      get
      {
        return ((CODUReflectionManager)m_ODUManager).MasterCommunityType;
      }
    }

    public CBRSObj BRSObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).BRSObj; }
    }

    /// <summary>
    /// Looks up this side's antenna parameters object on every access.
    /// </summary>
    public CAntennaParamsObj AntennaParamsObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal); }
    }

    /// <summary>
    /// Writes the gain into the manager's antenna parameters object first and then marks
    /// ANTENNA_GAIN dirty; there is no getter, so read the value back through AntennaParamsObj.
    /// FeederLoss below works the same way.
    /// </summary>
    public int AntennaGain
    {
      set
      {
        ((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal).AntennaGain = value;
        addDirtyAttribute(BLConsts.eObjFields.ANTENNA_GAIN, value);
      }
    }

    public int FeederLoss
    {
      set
      {
        ((CODUReflectionManager)m_ODUManager).get_AntennaParamsObj(m_isLocal).FeederLoss = value;
        addDirtyAttribute(BLConsts.eObjFields.FEEDER_LOSS, value);
      }
    }
    
    /// <summary>
    /// A null assignment is stored but marks nothing dirty; a non-null wrapper is marked through
    /// its RateIndex rather than the object itself.
    /// </summary>
    public CCBWRateWrapper DesiredRate
    {
      get { return m_desiredRate; }
      set
      {
        m_desiredRate = value;
        if (m_desiredRate != null)
        {
          addDirtyAttribute(BLConsts.eObjFields.DESIRED_RATE_INDEX, m_desiredRate.RateIndex);
        }
      }
    }

    /// <summary>
    /// Marks the same DESIRED_RATE_INDEX field as DesiredRate but leaves m_desiredRate unchanged,
    /// so DesiredRate can still return an older wrapper.
    /// </summary>
    public int DesiredRateIndex
    {
      set { addDirtyAttribute(BLConsts.eObjFields.DESIRED_RATE_INDEX, value); }
    }

    public CCBWRateWrapper CurrentRate
    {
      get { return m_currentRate; }
    }

    public int RadioFrameDurationValue
    {
      get { return m_radioFrameDurationValue; }
    }

    /// <summary>
    /// Fetched from the manager for this side on each access, not cached.
    /// </summary>
    public Dictionary<int, int> MaxTxPowerValues
    {
      get
      {
        return ((CODUReflectionManager)m_ODUManager).get_MaxTxPowerValues(m_isLocal);
      }
    }

    public int MinTxPowerValue
    {
      get { return m_minTxPowerValue; }
    }
    public int TxPowerValue
    {
      get { return m_TxPowerValue; }
      set
      {
        m_TxPowerValue = value;
        addDirtyAttribute(BLConsts.eObjFields.TX_POWER_VALUE, m_TxPowerValue);
      }
    }

    /// <summary>
    /// Unlike TxPowerValue, this setter only changes the local field and marks nothing dirty.
    /// </summary>
    public int TxPowerCurrentValue
    {
      get { return m_TxPowerCurrentValue; }
      set
      {
        m_TxPowerCurrentValue = value;
      }
    }

    public bool TxPowerEnabled
    {
      get { return m_TxPowerEnabled; }
    }

    public ArrayList AvailableRates
    {
      get
      {
        return ((CODUReflectionManager)m_ODUManager).get_AvailableRates(m_isLocal);
      }
    }

    public Dictionary<int, CODUReflectionManager.SPossibleServices> PossibleServicesValues
    {
      get { return ((CODUReflectionManager)m_ODUManager).PossibleServicesValues; }
    }

    public int AvailableTrunks
    {
      get { return m_availableTrunks; }
    }

    public SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> ARAPossibleServicesValues
    {
      get { return ((CODUReflectionManager)m_ODUManager).ARAPossibleServicesValues; }
    }
    public SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> ARAAvailableServicesValues
    {
      get { return ((CODUReflectionManager)m_ODUManager).ARAAvailableServicesValues; }
    }

    public CARAServiceWrapper ActiveService
    {
      get { return ((CODUReflectionManager)m_ODUManager).ActiveService; }
    }

    public int ARATDMSrvEval
    {
      get { return m_ARATDMSrvEval; }
      set
      {
        m_ARATDMSrvEval = value;
        addDirtyAttribute(BLConsts.eObjFields.ARA_TDM_SERVICE_VALUE, m_ARATDMSrvEval);
      }
    }

    public int LinkDistance
    {
      get { return m_linkDistance; }
    }

    /// <summary>
    /// Calls get_BasicDataSiteObj twice; when it returns null the getter falls back to 0, while the
    /// setter marks basic_link_srvMode dirty whether or not that object exists.
    /// </summary>
    public int OperationMode
    {
      get
      {
        if (m_ODUManager.get_BasicDataSiteObj(m_isLocal) != null)
        {
          return m_ODUManager.get_BasicDataSiteObj(m_isLocal).OperationModeObj.AttrValue;
        }
        return 0;
      }

      set
      {
        addDirtyAttribute(BLConsts.eObjFields.basic_link_srvMode, value);
      }
    }

    public int MaxEthInfoRate
    {
      get { return m_maxEthInfoRateValue; }
      set
      {
        m_maxEthInfoRateValue = value;
        addDirtyAttribute(BLConsts.eObjFields.MAX_ETHERNET_RATE, m_maxEthInfoRateValue);
      }
    }

    /// <summary>
    /// Same split as CurrentChannelBandwidthValue: the setter writes m_desiredAirFrequency, the
    /// getter reads m_currentAirFrequency.
    /// </summary>
    public int CurrentAirFrequency
    {
      get { return m_currentAirFrequency; }
      set
      {
        m_desiredAirFrequency = value;
        addDirtyAttribute(BLConsts.eObjFields.AIR_FREQUENCY, m_desiredAirFrequency);
      }
    }

    public int AirFrequencyResolution
    {
      get { return m_airFrequencyResolution; }
    }

    /// <summary>
    /// Each read re-parses the eGCBRS entry of the general cookie. The setter updates the cache
    /// first and replaces GeneralCookie only when SetToGeneralCookie reports success; on failure
    /// the cookie keeps its old entry, and the next read returns that entry if it is numeric,
    /// otherwise the cached new value.
    /// </summary>
    public int AirBandPlan
    {
      get
      {
        string gc = GetFromGeneralCookie(eGeneralCookies.eGCBRS);
        if (GlobalMethods.IsNumeric(gc))
        {
          m_airBandPlan = Convert.ToInt32(gc);
        }
        return m_airBandPlan;
      }
      set
      {
        m_airBandPlan = value;
        string newGeneralCookie = string.Empty;
        // The concatenation turns the integer into its decimal string before it goes into the
        // cookie.
        if (SetToGeneralCookie("" + value, eGeneralCookies.eGCBRS, ref newGeneralCookie))
          GeneralCookie = newGeneralCookie;
      }
    }

    public int BuzzerAdminState
    {
      get { return m_buzzerAdminState; }
      set
      {
        m_buzzerAdminState = value;
        addDirtyAttribute(BLConsts.eObjFields.INIT_BUZZER_ADMIN_STATE, value);
      }
    }

    public CProductID.eMismatch LinkWorkingMode
    {
      get { return m_linkWorkingMode; }
    }

    public int CommonMajorLinkVersion
    {
      get { return m_commonMajorLinkVersion; }
    }

    public int CommonMinorLinkVersion
    {
      get { return m_commonMinorLinkVersion; }
    }

    public int DesiredTrunks
    {
      get { return m_desiredTrunks; }
      set
      {
        m_desiredTrunks = value;
        addDirtyAttribute(BLConsts.eObjFields.DESIRED_NUMBER_OF_TDM_TRUNKS, value);
      }
    }

    public CTDMJBObj TDMJBObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_TDMJBObj(m_isLocal); }
    }

    /// <summary>
    /// Only when the manager has a jitter buffer object for this side is the size stored into it
    /// and TDM_JB_SIZE marked; otherwise the assignment is silently dropped.
    /// </summary>
    public int TdmJitterBufferSize
    {
      set
      {
        if (((CODUReflectionManager)m_ODUManager).get_TDMJBObj(m_isLocal) != null)
        {
          ((CODUReflectionManager)m_ODUManager).get_TDMJBObj(m_isLocal).TdmJitterBufferSize = value;
          addDirtyAttribute(BLConsts.eObjFields.TDM_JB_SIZE, value);
        }
      }
    }

    /// <summary>
    /// Marks the evaluation size field only; no local or manager object is updated.
    /// </summary>
    public int TdmJitterBufferSizeEval
    {
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.TDM_JB_EVAL_SIZE, value);
      }
    }

    /// <summary>
    /// Same null fallback as OperationMode: with no basic data site object the getter returns the
    /// enum value 0.
    /// </summary>
    public GlobalConsts.eLinkLock LinkLock
    {
      get
      {
        if (m_ODUManager.get_BasicDataSiteObj(m_isLocal) != null)
        {
          return (GlobalConsts.eLinkLock)m_ODUManager.get_BasicDataSiteObj(m_isLocal).LinkLockObj.AttrValue;
        }
        return (GlobalConsts.eLinkLock)(0);
      }
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.LINK_LOCK_STATE, (int)value);
      }
    }

    public override CIDU IDUObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_IDUObj(m_isLocal); }
    }

    /// <summary>
    /// Returns NA when the manager has no basic data site object for this side.
    /// </summary>
    public GlobalConsts.eLinkStatus LinkStatus
    {
      get
      {
        if (m_ODUManager.get_BasicDataSiteObj(m_isLocal) != null)
        {
          return m_ODUManager.get_BasicDataSiteObj(m_isLocal).LinkStatus;
        }
        return GlobalConsts.eLinkStatus.NA;
      }
    }

    public string LinkName
    {
      set { addDirtyAttribute(BLConsts.eObjFields.basic_link_name, value); }
    }

    public string LinkId
    {
      set { addDirtyAttribute(BLConsts.eObjFields.basic_link_ssid, value); }
    }

    public int MaxEIRP
    {
      get { return m_maxEIRP; }
    }

    public int AirMaxfreq
    {
      get { return m_airMaxFreq; }
    }

    public int AirMinfreq
    {
      get { return m_airMinFreq; }
    }

    public int AvailableTrunksT1
    {
      get { return m_availableTrunksT1; }
    }

    public GlobalConsts.eTrunksType TDMType
    {
      set { addDirtyAttribute(BLConsts.eObjFields.TDM_TRUNK_TYPE, (int)value); }
    }

    public GlobalConsts.eTrunksType TDMTypeEval
    {
      set { addDirtyAttribute(BLConsts.eObjFields.TDM_TRUNK_TYPE_EVAL, (int)value); }
    }

    public BLConsts.eTDMLineCodings TDMLineCoding
    {
      get { return (BLConsts.eTDMLineCodings)m_TDMLineCoding; }
      set
      {
        m_TDMLineCoding = (int)value;
        addDirtyAttribute(BLConsts.eObjFields.TDM_LINE_CODING, m_TDMLineCoding);
      }
    }


    public SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> TXClockTable
    {
      get { return m_TXClockTable; }
    }
    /// <summary>
    /// Only indices already present in the table are updated and marked; an unknown index is
    /// ignored. The trunk index travels as the extra index argument of addDirtyAttribute, and the
    /// state as the value.
    /// </summary>
    public void setTxClockValue(GlobalConsts.eTrunkIndices p_index, GlobalConsts.eTXClockStates p_state)
    {
      if (m_TXClockTable.ContainsKey(p_index))
      {
        m_TXClockTable[p_index] = p_state;
        addDirtyAttribute(BLConsts.eObjFields.TX_CLOCK_STATE, (int)p_state, (int)p_index);
      }
    }

    /// <summary>
    /// Enum.IsDefined guards the cast: any cached integer that is not a declared member maps to
    /// eTXClockUnavailable instead of an undeclared enum value.
    /// </summary>
    public GlobalConsts.eTXClockAvailableStates TXClockAvailbaleState
    {
      get
      {
        if (Enum.IsDefined(typeof(GlobalConsts.eTXClockAvailableStates), m_TXClockAvailableState))
        {
          return (GlobalConsts.eTXClockAvailableStates)m_TXClockAvailableState;
        }
        return GlobalConsts.eTXClockAvailableStates.eTXClockUnavailable;
      }
    }

    public CARAServiceWrapper UnavailableE1Service
    {
      get { return ((CODUReflectionManager)m_ODUManager).UnavailableE1Service; }
    }

    public CARAServiceWrapper UnavailableT1Service
    {
      get { return ((CODUReflectionManager)m_ODUManager).UnavailableT1Service; }
    }

    public SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> LoopbackTable
    {
      get { return m_loopbackTable; }
    }
    /// <summary>
    /// Same rule as setTxClockValue: only existing trunk indices are changed and marked, with the
    /// trunk index passed as the extra argument.
    /// </summary>
    public void setLoopbackValue(GlobalConsts.eTrunkIndices p_index, GlobalConsts.eLoopback p_state)
    {
      if (m_loopbackTable.ContainsKey(p_index))
      {
        m_loopbackTable[p_index] = p_state;
        addDirtyAttribute(BLConsts.eObjFields.TDM_LOOPBACK, (int)p_state, (int)p_index);
      }
    }

    public int ActiveTrunks
    {
      get { return m_activeTrunks; }
    }

    public string SfpProperties
    {
      get { return m_sfpProperties; }
    }

    public int NumOfSfpPorts
    {
      get { return m_numOfSfpPorts; }
    }

    public GlobalConsts.eDFSType DFSType
    {
      get { return (GlobalConsts.eDFSType)m_dfsType; }
    }

    public int ChannelsNumber
    {
      get { return m_channelsNumber; }
    }

    public bool ACSEnabled
    {
      get { return m_ACSEnabled; }
    }

    public bool DFSEnabled
    {
      get { return m_DFSEnabled; }
    }

    /// <summary>
    /// The setter writes the desired mode; the getter keeps returning the current mode until the
    /// next refresh.
    /// </summary>
    public int IDUDetectionMode
    {
      get { return m_currentIDUDetectionMode; }
      set
      {
        m_desiredIDUDetectionMode = value;
        addDirtyAttribute(BLConsts.eObjFields.IDU_DETECTION_MODE, m_desiredIDUDetectionMode);
      }
    }

    public SortedList<string, BLConsts.SComboInfo> ComboInfoList
    {
      get
      {
        return ((CODUReflectionManager)m_ODUManager).get_ComboInfoList(m_isLocal);
      }
    }

    public string SwitchSubBand
    {
      get
      {
        return m_switchSubBand;
      }
      set
      {
        m_switchSubBand = value;
        addDirtyAttribute(BLConsts.eObjFields.SWITCH_SUB_BAND, value);
      }
    }

    public int SubBandNumber
    {
      get
      {
        return m_subBandNumber;
      }
    }

    /// <summary>
    /// The getter returns the key last read by UpdateObjData, not the one just assigned.
    /// </summary>
    public string LicenseKey
    {
      get
      {
        return m_licenseKey;
      }
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.LICENSE_KEY, value);
      }
    }

    public CHotStandby HotStandbyObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_HotStandbyObj(m_isLocal); }
    }

    public CHotStandby.eHotStandbyModes HotStandbyMode
    {
      set { addDirtyAttribute(BLConsts.eObjFields.ACTIVE_PROTECTION_MODE, (int)value); }
    }

    public int MaxMir
    {
      get
      {
        return m_maxMir;
      }
    }


    internal List<CChatMessage> ChatMessages
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_ChatMessages(m_isLocal); }
    }

    internal string ChatMessage
    {
      set { addDirtyAttribute(BLConsts.eObjFields.CHAT_MESSAGE, value); }
    }

    internal int TypingInProcess
    {
      set { addDirtyAttribute(BLConsts.eObjFields.TYPING_IN_PROCESS, value); }
    }
    #endregion // Public

    #region Properties

    public CRingDataObj RingObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_RingDataObj(m_isLocal); }
    }

    public CRingDataObj.eRingLinkMode RingLinkMode
    {
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.RING_LINK_MODE, (int)value);
      }
    }

    public void SetRingId(int p_index, int p_value)
    {
      addDirtyAttribute(BLConsts.eObjFields.RING_ID, p_value, p_index);
    }

    public int RingMaxAllowedTimeFromLastRPM
    {
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.RING_MAX_ALLOWED_TIME_FROM_LAST_RPM, value);
      }
    }

    /// <summary>
    /// The assigned value is multiplied by 1000 before it is marked, so 5 is recorded as 5000;
    /// inputs above 2147483 exceed the int range after scaling.
    /// </summary>
    public int RingMinRequiredTimeForRecovery
    {
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.RING_MIN_REQUIRED_TIME_FOR_RECOVERY, value * 1000);
      }
    }

    /// <summary>
    /// Read live from the manager; the setter only marks HUB_BRIDGE_MODE, so the getter shows the
    /// new mode only once the manager's own value changes.
    /// </summary>
    public GlobalConsts.eOduBridgeMode HubBridgeMode
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_HubBridgeMode(m_isLocal); }
      set
      {
        addDirtyAttribute(BLConsts.eObjFields.HUB_BRIDGE_MODE, (int)value);
      }
    }

    public IVLANTaggingData VLANTaggingObj
    {
      get { return ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal); }
    }

    /// <summary>
    /// Takes no argument: it marks the egress modes currently held by the manager's VLAN tagging
    /// object, so callers change that object first and then call this. The sibling SetVLAN methods
    /// below follow the same order.
    /// </summary>
    public void SetVLANEgressModes()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_EGRESS_MODES, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).EgressModes) ;
    }

    public void SetVLANIngressModes()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_INGRESS_MODES, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).IngressModes);
    }
    public void SetVLANPortDefVID()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_PORT_DEF_VID, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).PortDefVID);
    }
    public void SetVLAN_LAN1_UntaggedVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_LAN1_UNTAGGED_VIDS, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).LAN1.UntaggedVIDs);
    }

    public void SetVLAN_LAN2_UntaggedVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_LAN2_UNTAGGED_VIDS, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).LAN2.UntaggedVIDs);
    }

    public void SetVLAN_SFP_UntaggedVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_SFP_UNTAGGED_VIDS, ((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).SFP.UntaggedVIDs);
    }

    /// <summary>
    /// The LAN1 port is cast to IInterfacePortWithFiltering; if the port object does not implement
    /// it, the cast throws InvalidCastException, which nothing here catches. The LAN2 and SFP
    /// versions behave the same.
    /// </summary>
    public void SetVLAN_LAN1_FilteredVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_LAN1_FILTERED_VIDS, ((IInterfacePortWithFiltering)((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).LAN1).FilteredVIDs);
    }

    public void SetVLAN_LAN2_FilteredVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_LAN2_FILTERED_VIDS, ((IInterfacePortWithFiltering)((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).LAN2).FilteredVIDs);
    }

    public void SetVLAN_SFP_FilteredVIDs()
    {
      addDirtyAttribute(BLConsts.eObjFields.VLAN_SFP_FILTERED_VIDS, ((IInterfacePortWithFiltering)((CODUReflectionManager)m_ODUManager).get_VLANTaggingObj(m_isLocal).SFP).FilteredVIDs);
    }

    /// <summary>
    /// Value read from the manager in UpdateObjData; there is no setter.
    /// </summary>
    public bool BridgeConfigEnabled
    {
      get { return m_bridgeConfigMode; }
    }

    #endregion

    #region Internal

    #endregion // Internal

    #region Protected

    #endregion // Protected

    #region Events
    /// <summary>
    /// Raised with no arguments each time the manager's TDMEvaluated event reaches
    /// ODUManager_TDMEvaluationFinished.
    /// </summary>
    public delegate void TDMEvaluationFinishedEventHandler();

    public event TDMEvaluationFinishedEventHandler TDMEvaluationFinished;
    #endregion // Events

    #region Constructors
    /// <summary>
    /// The base constructor runs first; addHandlers subscribes only if m_ODUManager is non-null by
    /// then, and a failure is logged while construction still completes.
    /// </summary>
    public CODUReflectionObj(CODUReflectionManager p_ODUReflectionManager, bool p_isLocal)
      : base(p_ODUReflectionManager, p_isLocal)
    {
      try
      {
        addHandlers();
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }
    #endregion // Constructors

    #region Implementation of IDisposable

    /// <summary>
    /// Subscribes to the manager's TDMEvaluated event; the manager's delegate keeps a reference to
    /// this object, so it must be paired with removeHandlers in Dispose.
    /// </summary>
    private void addHandlers()
    {
      try
      {
        if (m_ODUManager != null)
        {
          ((CODUReflectionManager)m_ODUManager).TDMEvaluated += new CODUReflectionManager.TDMEvaluatedEventHandler(ODUManager_TDMEvaluationFinished);
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Unsubscribing with a new delegate instance works because delegates compare equal when they
    /// wrap the same method on the same target.
    /// </summary>
    private void removeHandlers()
    {
      try
      {
        if (m_ODUManager != null)
        {
          ((CODUReflectionManager)m_ODUManager).TDMEvaluated -= new CODUReflectionManager.TDMEvaluatedEventHandler(ODUManager_TDMEvaluationFinished);
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    #endregion // Implementation of IDisposable

    #region Dispose pattern
    /// <summary>
    /// m_disposed makes the body run once. Handlers and the cached rate are released only on an
    /// explicit dispose (disposing true), while base.Dispose runs in both cases. If anything throws
    /// before m_disposed is set, the exception is logged and a later call runs the body again.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      try
      {
        if (!m_disposed)
        {
          if (disposing)
          {
            removeHandlers();
            freeResources();
          }

          base.Dispose(disposing);
          m_disposed = true;
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }
    #endregion // Dispose Pattern

    #region Methods
    /// <summary>
    /// Keeps the elements of the first list, in its order, that IndexOf (Equals) finds in the
    /// second; duplicates in the first list are kept, so [1, 2, 2, 3] with [2, 3] gives [2, 2, 3].
    /// A null argument or any exception gives an empty list.
    /// </summary>
    public ArrayList intersectArrays(ArrayList p_firstArray, ArrayList p_secondArray)
    {
      try
      {
        int tmpIndex = -1;
        ArrayList rstArray = null;

        rstArray = new ArrayList();
        if (p_firstArray != null && p_secondArray != null)
        {
          for (int currIndex = 0; currIndex < p_firstArray.Count; currIndex++)
          {
            tmpIndex = p_secondArray.IndexOf(p_firstArray[currIndex]);
            if (tmpIndex != -1)
            {
              rstArray.Add(p_firstArray[currIndex]);
            }
          }
        }

        return rstArray;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return new ArrayList();
      }
    }

    /// <summary>
    /// Matches by CBWValue only and returns the items from the first collection; the break stops at
    /// the first match, so each item of the first collection appears at most once. Cost grows with
    /// the product of both sizes.
    /// </summary>
    public List<CCBWItemWrapper> intersectCBWArrays(ICollection<CCBWItemWrapper> p_firstArray, ICollection<CCBWItemWrapper> p_secondArray)
    {
      try
      {
        List<CCBWItemWrapper> rstArray = new List<CCBWItemWrapper>();

        if (p_firstArray != null && p_secondArray != null)
        {
          foreach (CCBWItemWrapper elementA in p_firstArray)
          {
            foreach (CCBWItemWrapper elementB in p_secondArray)
            {
              if (elementA.CBWValue == elementB.CBWValue)
              {
                rstArray.Add(elementA);
                break;
              }
            }
          }
        }

        return rstArray;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return new List<CCBWItemWrapper>();
      }
    }


    /// <summary>
    /// Searches this side's available bandwidths for an exact CBWValue match and returns its state;
    /// a null or empty list, or no match, gives eCBWBlocked. On an exception the integer -1 cast to
    /// the enum is returned instead.
    /// </summary>
    public GlobalConsts.eCBWACSStates getCBWStateByValue(int p_CBWValue)
    {
      try
      {
        GlobalConsts.eCBWACSStates tmpACSState = GlobalConsts.eCBWACSStates.eCBWBlocked;
        List<CCBWItemWrapper> cbwItems = ((CODUReflectionManager)m_ODUManager).get_AvailableChannelBandwidths(m_isLocal);
        if (cbwItems != null && cbwItems.Count > 0)
        {
          foreach (CCBWItemWrapper elem in cbwItems)
          {
            if (elem.CBWValue == p_CBWValue)
            {
              tmpACSState = elem.CBWState;
              break;
            }
          }
        }
        return tmpACSState;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return ((GlobalConsts.eCBWACSStates)(-1));
      }
    }

    /// <summary>
    /// Builds display strings for one ARA service looked up by bitmap. A non-negative ServiceIndex
    /// puts ARA_ADAPTIVE_RATE_STR in slot 0; when the service is available, one slot follows per
    /// rate index from MinRateIndex to MaxRateIndex. Example: ServiceIndex 0, Min 2, Max 4 gives
    /// arrLen 2, raised to 3, an array of 4 with the adaptive string at 0 and rates for indices 2
    /// to 4 at slots 1 to 3.
    /// </summary>
    public string[] getServiceRatesList(int p_serviceBitmap)
    {
      try
      {
        string[] rstValues = null;
        double tmpRateValue = 0.0;
        int cnt = 0;
        int arrLen = 0;
        int arrayStart = 1;
        CARAServiceWrapper tmpCARAPossibleServices = null;
        SortedList<GlobalConsts.eTDMBitmask, CARAServiceWrapper> tmpCARAAvailableServicesValues = ((CODUReflectionManager)m_ODUManager).ARAAvailableServicesValues;
        // Returns null when the bitmap is not in the list, the entry is null, or the service has a
        // negative ServiceIndex and is not available.
        if (tmpCARAAvailableServicesValues != null && tmpCARAAvailableServicesValues.ContainsKey((GlobalConsts.eTDMBitmask)p_serviceBitmap)) 
        {
            tmpCARAPossibleServices = tmpCARAAvailableServicesValues[(GlobalConsts.eTDMBitmask)p_serviceBitmap];
            if (tmpCARAPossibleServices != null)
            {
#region ARASuppurt
                #region props
                if (tmpCARAPossibleServices.ServiceIndex >= 0)
                {
                  rstValues = new string[arrayStart];
                  cnt = 0;
                  rstValues.SetValue(GlobalConsts.ARA_ADAPTIVE_RATE_STR, cnt);
                }
                #endregion
                if (tmpCARAPossibleServices.IsAvailable)
                {
                  // A negative span (Max below Min) skips the rate slots, leaving either the
                  // one-slot adaptive array or null.
                  arrLen = (tmpCARAPossibleServices.MaxRateIndex - tmpCARAPossibleServices.MinRateIndex);
                  if (arrLen >= 0)
                  {
                    if (tmpCARAPossibleServices.ServiceIndex >= 0)
                    {
                      arrLen++;
                      string[] rstValues1 = new string[arrLen + 1];
                      Array.Copy(rstValues, rstValues1, Math.Min(rstValues.Length, rstValues1.Length));
                      rstValues = rstValues1;
                      cnt = arrayStart;
                    }
                    else
                    {
                      // Without the adaptive slot the array has arrLen + 1 entries, one per index
                      // from Min to Max inclusive, filled from slot 0.
                      rstValues = new string[arrLen + 1];
                      cnt = 0;
                    }
                    for (int i = tmpCARAPossibleServices.MinRateIndex; i <= tmpCARAPossibleServices.MaxRateIndex; i++)
                    {
                      // Uses the bandwidth cached at the last refresh, so the strings change only
                      // after UpdateObjData.
                      tmpRateValue = CCBWRateWrapper.GetRateValueByIndex(m_currentChannelBandwidthValue, i);
                      // A rate of zero or less leaves that slot null, but cnt still advances so
                      // later rates keep their positions.
                      if (tmpRateValue > 0)
                      {
                        rstValues.SetValue(tmpRateValue.ToString(), cnt);
                      }
                      cnt++;
                    }
                  }
                }
#endregion
            }
        }

        return rstValues;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return null;
      }
    }

    /// <summary>
    /// Marks LINK_RESYNCHRONIZE with 1 and immediately calls setObjData, returning its result; any
    /// exception yields false.
    /// </summary>
    public bool Resynchronize()
    {
      try
      {
        addDirtyAttribute(BLConsts.eObjFields.LINK_RESYNCHRONIZE, 1);
        return setObjData();
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return (false);
      }
    }

    /// <summary>
    /// The stored string puts the frequency first, then the bandwidth, opposite to the parameter
    /// order, so a bandwidth of 20 with a frequency of 5800 records 5800,20.
    /// </summary>
    public void SetInstallAndCBWValue(int p_CBWvalue, int p_freqValue)
    {
      try
      {
        m_installFreqAndCBWValue = p_freqValue.ToString() + "," + p_CBWvalue.ToString();
        addDirtyAttribute(BLConsts.eObjFields.INSTALL_FREQUENCE_AND_BANDWIDTH, m_installFreqAndCBWValue);
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Marks AIR_SCANNING_OPER_STATE once per key, with the key as index and its value as the
    /// state; the list must not be null, since nothing here catches the exception.
    /// </summary>
    public void SetChannelsOperState(SortedList<int, int> p_channelsStateList)
    {
      foreach (int i in p_channelsStateList.Keys)
      {
        addDirtyAttribute(BLConsts.eObjFields.AIR_SCANNING_OPER_STATE, p_channelsStateList[i], i);
      }          

    }

    /// <summary>
    /// Passes state and port index straight through without range checks; the failure action and
    /// external alarm setters below do the same.
    /// </summary>
    public void SetEthernetPortAdminState(int p_state, int p_index)
    {
      addDirtyAttribute(BLConsts.eObjFields.ETHERNET_PORT_ADMINISTRATIVE_STATE, p_state, p_index);
    }

    public void SetEthernetPortFailureAction(int p_action, int p_index)
    {
      addDirtyAttribute(BLConsts.eObjFields.ETHERNET_PORT_FAILURE_ACTION, p_action, p_index);
    }

    public void SetExternalAlarmAdminState(int p_state, int p_index)
    {
      addDirtyAttribute(BLConsts.eObjFields.EXTERNAL_ALARM_ADMINISTRATIVE_STATE, p_state, p_index);
    }

    public void SetExternalAlarmInputText(string p_text, int p_index)
    {
      addDirtyAttribute(BLConsts.eObjFields.EXTERNAL_ALARM_INPUT_TEXT, p_text, p_index);
    }


    #endregion // Methods

    #region Events Handlers
    /// <summary>
    /// Reloads every cached field for this side from the manager and raises the data-updated
    /// notification only after all reads succeed. With no manager it returns true without touching
    /// anything. If a read throws, fields assigned before it keep their new values, the rest keep
    /// old ones, no notification is raised and false is returned.
    /// </summary>
    protected override bool UpdateObjData(GlobalConsts.eQueryStages p_queryStage)
    {
      try
      {
        if (m_ODUManager != null)
        {
          m_currentChannelBandwidthValue = ((CODUReflectionManager)m_ODUManager).get_CurrentChannelBandwidthValue(m_isLocal);

          m_radioFrameDurationValue = m_ODUManager.RadioFrameDurationValue;

          m_minTxPowerValue = ((CODUReflectionManager)m_ODUManager).get_MinTxPowerValue(m_isLocal);
          m_TxPowerValue = ((CODUReflectionManager)m_ODUManager).get_TxPowerValue(m_isLocal);
          m_TxPowerCurrentValue = ((CODUReflectionManager)m_ODUManager).get_TxPowerCurrentValue(m_isLocal);
          m_TxPowerEnabled = ((CODUReflectionManager)m_ODUManager).get_TxPowerEnabled(m_isLocal);

          // The rate wrapper comes from BuildRateObj, which returns null unless a derived class
          // overrides it.
          m_currentRate = BuildRateObj(((CODUReflectionManager)m_ODUManager).get_CurrentRateIndex(m_isLocal));

          m_availableTrunks = ((CODUReflectionManager)m_ODUManager).AvailableTrunks;

          m_linkDistance = ((CODUReflectionManager)m_ODUManager).get_LinkDistance(m_isLocal);

          m_maxEthInfoRateValue = ((CODUReflectionManager)m_ODUManager).get_MaxEthInfoRate(m_isLocal);

          m_currentAirFrequency = ((CODUReflectionManager)m_ODUManager).get_AirFrequency(m_isLocal);
          m_airFrequencyResolution = ((CODUReflectionManager)m_ODUManager).get_AirFrequencyResolution(m_isLocal);

          //Management Segment
          m_generalCookie = m_ODUManager.get_GeneralCookie(m_isLocal);

          m_buzzerAdminState = ((CODUReflectionManager)m_ODUManager).get_BuzzerAdminState(m_isLocal);

          m_readCommunity = m_ODUManager.get_ReadCommunity(m_isLocal);

          m_productID = m_ODUManager.get_ProductID(m_isLocal);

          m_linkWorkingMode = ((CODUReflectionManager)m_ODUManager).get_LinkWorkingMode(m_isLocal);
          m_commonMajorLinkVersion = ((CODUReflectionManager)m_ODUManager).get_CommonMajorLinkVersion(m_isLocal);
          m_commonMinorLinkVersion = ((CODUReflectionManager)m_ODUManager).get_CommonMinorLinkVersion(m_isLocal);

          m_desiredTrunks = ((CODUReflectionManager)m_ODUManager).DesireTrunks;

          m_currentVLANPriority = m_ODUManager.get_VLANPriority(m_isLocal);
          m_currentVLANId = m_ODUManager.get_VLANId(m_isLocal);
          m_maxEIRP = ((CODUReflectionManager)m_ODUManager).get_MaxEIRP(m_isLocal);
          m_airMaxFreq = ((CODUReflectionManager)m_ODUManager).get_AirMaxFrequency(m_isLocal);
          m_airMinFreq = ((CODUReflectionManager)m_ODUManager).get_AirMinFrequency(m_isLocal);

          m_availableTrunksT1 = ((CODUReflectionManager)m_ODUManager).AvailableTrunksT1;
          m_TDMLineCoding = ((CODUReflectionManager)m_ODUManager).TDMLineCoding;
          // setTxClockValue later writes into whatever table object this returns.
          m_TXClockTable = ((CODUReflectionManager)m_ODUManager).TXClockTable;
          m_TXClockAvailableState = ((CODUReflectionManager)m_ODUManager).TXClockAvailableState;
          m_loopbackTable = ((CODUReflectionManager)m_ODUManager).get_LoopbackTable(m_isLocal);
          m_activeTrunks = ((CODUReflectionManager)m_ODUManager).ActiveTrunks;

          m_sfpProperties = ((CODUReflectionManager)m_ODUManager).SfpProperties(m_isLocal);
          m_numOfSfpPorts = ((CODUReflectionManager)m_ODUManager).NumOfSfpPorts(m_isLocal);

            m_productName = m_ODUManager.get_ProductName(m_isLocal);

            m_dfsType = ((CODUReflectionManager)m_ODUManager).get_DFSType(m_isLocal);
            m_channelsNumber = ((CODUReflectionManager)m_ODUManager).get_ChannelsNumber(m_isLocal);
          m_ACSEnabled = ((CODUReflectionManager)m_ODUManager).get_ACSEnabled(m_isLocal);
          m_DFSEnabled = ((CODUReflectionManager)m_ODUManager).get_DFSEnabled(m_isLocal);

          m_currentIDUDetectionMode = ((CODUReflectionManager)m_ODUManager).get_IDUDetectionMode(m_isLocal);
          m_subBandNumber = ((CODUReflectionManager)m_ODUManager).get_SubBandNumber(m_isLocal);
          m_switchSubBand = ((CODUReflectionManager)m_ODUManager).get_SwitchSubBand(m_isLocal);
          m_licenseKey = ((CODUReflectionManager)m_ODUManager).get_LicenseKey(m_isLocal);

          m_maxMir = ((CODUReflectionManager)m_ODUManager).get_MaxMir(m_isLocal);
          m_sysObejctId = m_ODUManager.get_SysObejctId(m_isLocal);

          m_bridgeConfigMode = ((CODUReflectionManager)m_ODUManager).get_BridgeConfigMode(m_isLocal);

          m_telnetOn = ((CODUReflectionManager)m_ODUManager).get_TelnetOn(m_isLocal);
          m_rebootTime = ((CODUReflectionManager)m_ODUManager).get_RebootTime(m_isLocal);


          // Raised last so listeners see every field of this refresh already assigned.
          RaiseDataUpdated(p_queryStage);
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
        return (false);
      }
      return (true);
    }

    /// <summary>
    /// Ignores updates for another community type; only a match with m_communityType triggers a
    /// refresh with the given query stage.
    /// </summary>
    private void ODUManager_Updated(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
    {
      try
      {
        if (p_communityType == m_communityType)
        {
          UpdateObjData(p_queryStage);
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Relays the manager's notification to this object's TDMEvaluationFinished subscribers,
    /// skipping the call when there are none; a subscriber's exception is logged rather than
    /// propagated.
    /// </summary>
    private void ODUManager_TDMEvaluationFinished()
    {
      try
      {
        if (TDMEvaluationFinished != null)
        {
          TDMEvaluationFinished();
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Forwards the failure only when it concerns this object's community type.
    /// </summary>
    private void ODUManager_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
    {
      try
      {
        if (p_communityType == m_communityType)
        {
          RaiseFailedGetData(p_communityType, p_queryStage);
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Same community filter, but without a try block, so an exception from ReleaseReadonly reaches
    /// the caller.
    /// </summary>
    private void m_ODUManager_ReleaseReadonly(GlobalConsts.eCommunityType p_communityType)
    {
      if (p_communityType == m_communityType)
      {
        ReleaseReadonly();
      }
    }
    #endregion // Events Handlers

    #region Utils
    /// <summary>
    /// Hook for derived classes to turn a rate index into a wrapper; the base version returns null.
    /// </summary>
    protected virtual CCBWRateWrapper BuildRateObj(int p_rateIndex)
    {
      return null;
    }

    /// <summary>
    /// Called only from Dispose with disposing true; it drops the cached current rate.
    /// </summary>
    private void freeResources()
    {
      try
      {
        m_currentRate = null;
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }
    #endregion // Utils
  }
}
