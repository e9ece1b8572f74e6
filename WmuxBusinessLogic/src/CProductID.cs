using System;
using WmuxMVCInterfaces;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic
{
	/// <summary>
	/// Abstract description of one radio unit. Init attaches it to a device reflector, and every
	/// DataUpdated event from that reflector re-runs Refresh. Subclasses decide the feature flags
	/// in setSupportedFeatures and SiteSupportedFeatures.
	/// </summary>
	public abstract class CProductID : IDisposable
	{
		private bool m_disposed;

		#region Protected members

		protected CODUReflectionObj m_pODUReflectionObj = null;
		protected string m_ProductID = "";

		private bool m_isAccessProduct;
		private INIClass m_Ini;
		private string[] m_Range;
		private bool m_Enabled;
		private bool m_CurrentTxPowerSupported;
		private bool m_Buzzer;
		private GlobalConsts.eLinkStatus m_LinkState;
		protected bool m_CommunitySupported;
		protected bool m_AgingSupported;
		protected bool m_CEMSupported;
		protected bool m_CEMFailModeSupported;
		protected bool m_linkPasswordSupported;
		protected bool m_EAISupported;
		protected bool m_TTCSupported;
		protected bool m_TMCCSupported;
		protected bool m_AASupported;
		protected bool m_PMSupported;
		protected bool m_DateTimeClockSupported;
		protected bool m_EnhancedTxPowerSupported;
		protected bool m_rescueApplicationSupported;
		protected bool m_CBWSupported;
		private bool m_Failure;
		protected bool m_BackToFactorySupported;
		protected bool m_LinkDistanceSupported;
		protected bool m_DisabledFrequenciesSupported;
		protected bool m_IDUE2E1_AL_Supported;
		protected bool m_ARASupported;
		private bool m_unrecognizedProduct;
		protected bool m_ForwardsCompatibilitySupported;
		private int m_CommonAgentVersion;
		private bool m_CommonFutureAgentVersion;
		protected bool m_HSSSupported;
		protected bool m_MIRSupported;
		protected bool m_TDMBackupSupported;
		protected bool m_BRSSupported;
		private bool m_isBRSProduct;
		protected bool m_IPConfigureSupported;
		protected bool m_HSSP2Supported;
		protected bool m_TDMJBSupported;
		protected bool m_VLANSupported;
		protected bool m_LinkLockSupported;
		protected bool m_AntennaGainSupported;
		protected bool m_TdmTypeSupported;
		private bool m_isHighResolution;
		protected bool m_CentralFrequencySupported;
		protected bool m_isFCCDFSProduct;
		protected bool m_IDUDetectionModeSupported;
		protected bool m_HistoryEventsSupported;
		protected bool m_ComboProductsSupported;
		private SFamilyNames m_familyNames;
		protected bool m_serialNumberSupported;
		protected bool m_newRfpSupported;
		protected bool m_OPOSupported;
		protected bool m_ComboFreqBandIdSupported;
		protected bool m_AccUasSupported;
		protected bool m_chatSupported;
		protected bool m_SfpSupported;
		protected bool m_RingSupported;
		protected bool m_TelnetSupported;
		protected bool m_gbeSupported;

		/// <summary>
		/// Name of ACCESS families (all products)
		/// </summary>
        private const string ACCESS_PRODUCT_NAME = "ACCESS";

		protected const int NOT_FOUND = -1;

		/// <summary>
		/// Key of read community
		/// </summary>
		private const string KEY_READ_COMMUNITY = "ReadCommunity";
		private const string KEY_READ_WRITE_COMMUNITY = "ReadWriteCommunity";
		private const string KEY_TRAP_COMMUNITY = "TrapCommunity";

		/// <summary>
		/// SNMP variable name: ODU Agent Version 
		/// </summary>
        private const string VAR_MAJOR_AGENT_VERSION = "winlink1000OduAdmSnmpAgentVersion|0";

		/// <summary>
		/// SNMP variable name: ODU Agent Minor Version (max 99)
		/// </summary>
        private const string VAR_MINOR_AGENT_VERSION = "winlink1000OduAdmSnmpAgentMinorVersion|0";

		/// <summary>
		/// SNMP variable name: Common Agent Major Version
		/// </summary>
        private const string VAR_COMMON_MAJOR_AGENT_VERSION = "winlink1000OduAirMajorLinkIfVersion|0";

		/// <summary>
		/// SNMP variable name: Common Agent Minor Version (max 99)
		/// </summary>
        private const string VAR_COMMON_MINOR_AGENT_VERSION = "winlink1000OduAirMinorLinkIfVersion|0";

		/// <summary>
		/// SNMP variable name: Read Community
		/// </summary>
		private const string VAR_READ_COMMUNITY = "winlink1000OduReadCommunity|0";

		private const int MAJOR_AGENT_VERSION_FIVE = 5;

        /// <summary>
        /// This is a factor (coefficient) for calculating agent version.
        /// Major Agent version multiple with this factor to get final result.
        /// </summary>
        private const int MAJOR_AGENT_VERSION_MULT = 100;

		private const string ATTR_TX_POWER_MIN_VALUE = "winlink1000OduAirMinTxPower";
		private const string ATTR_TX_POWER_ENABLED = "winlink1000OduAirEnableTxPower";
		private const string ATTR_TX_POWER_MAX_VALUE = "winlink1000OduAirMaxTxPower";
		private const string RATE_6 = "6";
		private const string RATE_12 = "12";
		private const string RATE_18 = "18";
		private const string RATE_36 = "36";
		private const string RATE_48 = "48";
		private const char LINE_DELIMETER_CHAR = '|';
		private const char STRING_DELIMITER_CHAR = ',';
		private const string ENHANCED_TX_POWER_ENABLED = "1";
		private const int RETURN_VALUE_SNMPOK = 0;
		private const int RETURN_VALUE_SNMPNOSUCHNAME = 2;

		#region Setting Product Features
		/// <summary>
		/// check device is supported to thes Feature
		/// by Checking the his supported major agent version
		/// </summary>
		protected abstract void setSupportedFeatures();
		#endregion

        #region Access Versions
        /// <summary>
        /// Returns whether Loaded product is Site Access product of Embedded Access product
        /// Site Access - standalone product without Rescue/PVC functionality
        /// Embedded Access - Access product within VS (Rescue/PVC). Behaves like standalone unit
        /// </summary>
        public abstract bool IsVSAccessProduct { get;}
        /// <summary>
        /// Check whether device is supporting embedded Access products
        /// </summary>
        public abstract bool VSAccessSupported { get;}
        #endregion
        /// <summary>
        /// Check whether device is supporting cascaded products
        /// </summary>
        public abstract bool CascadedSupported { get;}
        #region Other capabilities supports
        /// <summary>
		/// Check whether device is supporting spectrum analayser
		/// </summary>
		public abstract bool SpectrumSupported { get; }
		/// <summary>
		/// Check whether device is supporting ATDD
		/// </summary>
		public abstract bool AtddSupported { get; }
		/// <summary>
		/// Check whether device is supporting diversity
		/// </summary>
		public abstract bool DiversitySupported { get; }
		/// <summary>
		/// Check whether device is supporting frame fill
		/// </summary>
		public abstract bool FrameFillSupported { get; }
		/// <summary>
		/// Check whether device is supporting CBW 40
		/// </summary>
		public abstract bool Cbw40Supported { get; }
		/// <summary>
		/// Check whether device is supporting Quality of Service
		/// </summary>
		public abstract bool QoSSupported { get; }
        /// <summary>
        /// Check whether device is supporting port connections info
        /// </summary>
        public abstract bool PortConnectionsSupported { get; protected set; }
        /// <summary>
        /// Check whether device is supporting line interface
        /// </summary>
        public abstract bool LineInterfaceSupported { get; protected set; }
        /// <summary>
        /// Check whether device is supporting ODU sync loss state
        /// </summary>
        public abstract bool OduSyncLossSupported { get; protected set; }
        /// <summary>
        /// Check whether device is supporting HSS
        /// </summary>
        public abstract bool HssOverTheEthernetSupported { get; protected set; }
        #endregion

        /// <summary>
        /// Gets all the features supported for the installed Version
        /// </summary>
        /// <param name="Version">Major Version</param>
        /// <param name="Res">Represent the relevant features for this version</param>
        /// <returns>True - Success, No Error; False - Error</returns>
        public abstract bool SiteSupportedFeatures(int Version, ref Features Res);

		private int m_MinRange = NOT_FOUND;
		private int m_MaxRange = NOT_FOUND;
		private int m_Increment = NOT_FOUND;
		private int m_Offset = NOT_FOUND;
		private int m_MinTX = NOT_FOUND;
		private int m_MaxTX = NOT_FOUND;
		private int m_MaxTX36 = NOT_FOUND;
		private int m_MaxTX48 = NOT_FOUND;
		/// <summary>
		/// -50 means the Tx power is unknown. getTxPower and TxPowerSupported both test this value.
		/// </summary>
		private int m_TxPower = -50;
		private string m_InventoryName = string.Empty;
		private string m_manualFreqOptionName = "";
		private string m_readOnlyCommunity = "";
		private string m_readWriteCommunity = "";
		private string m_trapCommunity = "";
		private eMismatch m_ForwardsCompatibility = eMismatch.eMSMNormal;

		protected string m_ProductNameStr = string.Empty;

		private GlobalConsts.eUserType m_userType = GlobalConsts.eUserType.User;
		private string m_urlAddress = string.Empty;

		#endregion

        /// <summary>
        /// Exceptions are only logged, so a half-initialised object can still be constructed.
        /// </summary>
        public CProductID()
        {
            try
            {
                initIniValues();
                GlobalMethods.Log("ProductID initialized...", false);
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        public bool CommunitySupported { get { return m_CommunitySupported; } }
        public bool CEMFailModeSupported { get { return m_CEMFailModeSupported; } }
        public bool CEMSupported { get { return m_CEMSupported; } }
        public bool LinkPasswordSupported { get { return m_linkPasswordSupported; } }
        public bool EAISupported { get { return m_EAISupported; } }

        public string InventoryName { get { return m_InventoryName; } }

        public string ProductId
        {
            get
            {
                return m_ProductID;
            }
            internal set
            {
                m_ProductID = value;
            }
        }

        public string ProductName
        {
            get
            {
                return m_ProductNameStr;
            }
            // Setting the name also overwrites the inventory name, keeping the two in step until
            // ReadINI or GetProductName runs again.
            internal set
            {
                m_ProductNameStr = value;
                m_InventoryName = m_ProductNameStr;
            }
        }

        public bool CurrentTxPowerSupport { get { return m_CurrentTxPowerSupported; } }
        public bool BuzzerSupport { get { return m_Buzzer; } }

        /// <summary>
        /// Indicates whether Tx power is known and enabled
        /// </summary>
        public bool TxPowerSupported()
        {
            try
            {
                // Needs a known power (not the -50 marker) and TxPowerEnabled. On units with
                // enhanced Tx power, TxPowerEnabled is the reflector's flag rather than m_Enabled.
                if (!(m_TxPower == -50) & TxPowerEnabled)
                {
                    return true;
                }
                return false;
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
                return false;
            }
        }

        public int TxPower { get { return m_TxPower; } }

        public bool TxPowerEnabled
        {
            get
            {
                // Enhanced units take the enable state from the device itself. Others use the flag
                // set by getTxPower or ReadINI.
                if (EnhancedTxPowerSupported)
                {
                    return EnhancedTxPowerEnabled;
                }
                return m_Enabled;
            }
        }

        public int Offset { get { return m_Offset; } }
        public int MinTx { get { return m_MinTX; } }
        public int MaxTx { get { return m_MaxTX; } }
        public int MaxTx36 { get { return m_MaxTX36; } }
        public int MaxTx48 { get { return m_MaxTX48; } }
        public bool AgingSupported { get { return m_AgingSupported; } }
        public int Increment { get { return m_Increment; } }
        public int MaxRange { get { return m_MaxRange; } }
        public int MinRange { get { return m_MinRange; } }
        public string[] Range { get { return m_Range; } }

        #region Setting supported features

        /// <summary>
        /// init all features
        /// </summary>
        protected virtual void resetAllSupportedFeatures()
        {
            try
            {
                m_Buzzer = false;
                // Resets to "F58", the same key ReadINI uses for an unidentified product, so a
                // reset unit reads the fallback INI section.
                m_ProductID = "F58";
                m_AgingSupported = false;
                m_CommunitySupported = false;
                m_CEMSupported = false;
                m_CEMFailModeSupported = false;
                m_linkPasswordSupported = false;
                m_EAISupported = false;
                m_TTCSupported = false;
                m_TMCCSupported = false;
                m_AASupported = false;
                m_PMSupported = false;
                m_DateTimeClockSupported = false;
                m_EnhancedTxPowerSupported = false;
                m_rescueApplicationSupported = false;
                m_CBWSupported = false;
                m_BackToFactorySupported = false;
                m_LinkDistanceSupported = false;
                m_DisabledFrequenciesSupported = false;
                m_IDUE2E1_AL_Supported = false;
                m_ARASupported = false;
                m_ForwardsCompatibilitySupported = false;
                m_TDMBackupSupported = false;
                m_HSSSupported = false;
                m_MIRSupported = false;
                m_BRSSupported = false;
                m_IPConfigureSupported = false;
                m_HSSP2Supported = false;
                m_TDMJBSupported = false;
                m_VLANSupported = false;
                m_LinkLockSupported = false;
                m_AntennaGainSupported = false;
                m_TdmTypeSupported = false;
                m_isHighResolution = false;
                m_CentralFrequencySupported = false;
                m_ProductNameStr = string.Empty;
                m_IDUDetectionModeSupported = false;
                m_HistoryEventsSupported = false;
                m_ComboProductsSupported = false;
                m_serialNumberSupported = false;
                m_newRfpSupported = false;
                m_OPOSupported = false;
                m_ComboFreqBandIdSupported = false;
                m_AccUasSupported = false;
                m_chatSupported = false;
                m_SfpSupported = false;
                m_RingSupported = false;
                m_TelnetSupported = false;
            }
            catch (System.Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }
        #endregion

		/// <summary>
		/// AgentVersion
		/// </summary>
        public int AgentVersion
        {
            get
            {
                ///This is for Sa rescue in VS
                if (Link.LinkType == GlobalConsts.eProjectType.eSA)
                {
                    return Link.LocalDeviceReflector.SupportedFeaturesObj.AgentVersion;
                }
                // Returns 0 when the reflector has no supported-features object, so callers see
                // version 0 rather than an exception.
                if (m_pODUReflectionObj.SupportedFeaturesObj != null)
                {
                    return m_pODUReflectionObj.SupportedFeaturesObj.AgentVersion;
                }
                else
                {
                    return 0;
                }
            }
        }
		/// <summary>
		/// CommonAgentVersion (Max 999)
		/// </summary>
		public int CommonAgentVersion { get {return m_CommonAgentVersion;} }
		#region EnhancedTxPower
		/// <summary>
		/// Is device support TTC
		/// </summary>
		public bool TTCSupported { get{return m_TTCSupported;} }
		#endregion
		#region TMCCInfo
		/// <summary>
		/// Is device support TMCC
		/// </summary>
		public bool TMCCSupported { get{return m_TMCCSupported;} }
		#endregion
		#region ActiveAlarms
		/// <summary>
		/// Is device support active alarms
		/// </summary>
		public bool ActiveAlarmsSupported { get{return m_AASupported;} }
		#endregion
		#region PM
		/// <summary>
		/// Is device support PM
		/// </summary>
		public bool PMSupported { get{return m_PMSupported;} }
		#endregion
		#region DateTimeClock
		/// <summary>
		/// Is device support date and time clock
		/// </summary>
		public bool DateTimeClockSupported { get{return m_DateTimeClockSupported;} }
		#endregion
		#region Enhanced Tx Power
        /// <summary>
        /// Indicates whether Enhanced power feature is enabled
        /// </summary>
		public bool EnhancedTxPowerEnabled { get { return m_pODUReflectionObj.TxPowerEnabled; } }
        /// <summary>
        /// Indicates whether Enhanced power feature is supported or not
        /// </summary>
		public bool EnhancedTxPowerSupported { get{return m_EnhancedTxPowerSupported;} }
		#endregion
		#region Rescue Application
		/// <summary>
		/// Is device support rescue application
		/// </summary>
		public bool RescueApplicationSupported { get{return m_rescueApplicationSupported;} }
		#endregion

		#region CBW 
		/// <summary>
		/// Is device supporting CBW (5/20MHz)
		/// </summary>
		public bool CBWSupported { get{return m_CBWSupported;} }

		#endregion

		#region BackToFactory
		/// <summary>
		/// Is device is supporting Back To Factory option
		/// </summary>
		public bool BackToFactorySupported { get { return m_BackToFactorySupported; } }
		#endregion

		#region Linkd Distance Calibration
		/// <summary>
		/// Is device is supporting Link Distance Callibarion
		/// </summary>
		public bool LinkDistanceSupported { get { return m_LinkDistanceSupported; } }
		#endregion

		#region Disabled Frequencies Calibration
		/// <summary>
		/// Is device is supporting Disabled Frequencies Callibarion
		/// </summary>
		public bool DisabledFrequenciesSupported { get { return m_DisabledFrequenciesSupported; } }
		#endregion

		#region IDUE2E1Al
		/// <summary>
		/// Is device is supporting IDUE2E1Al Callibarion
		/// </summary>
		public bool IDUE_2E1_AL_Supported { get { return m_IDUE2E1_AL_Supported; } }
		#endregion

		#region ARA
		/// <summary>
		/// Is device is supporting ARA Callibarion
		/// </summary>
		public bool ARASupported { get { return m_ARASupported; } }
		#endregion

		#region CommonAgentOld
		/// <summary>
		/// True if Agents version of both local and remote is future
		/// </summary>
		public bool CommonFutureAgentVersion { get { return m_CommonFutureAgentVersion; } }
		#endregion

		/// <summary>
		/// Indicates whether we try to communicate with devices with incompatible ODU Agent
		/// </summary>
		public bool ForwardsCompatibilitySupport { get { return m_ForwardsCompatibilitySupported; } }

		/// <summary>
		/// Provide Link's compatibility status
		/// </summary>
		public eMismatch ForwardsCompatibility { get { return m_ForwardsCompatibility; } }

		/// <summary>
		/// Last identified Link state
		/// It may be obsolete!!!
		/// </summary>
		public GlobalConsts.eLinkStatus LinkState { get { return m_LinkState; } }

		private void getForwardCompatibilityState()
		{
			try
			{
				// Without a reflector or its features object, the compatibility state stays as it
				// was.
				if (m_pODUReflectionObj == null || m_pODUReflectionObj.SupportedFeaturesObj == null)
				{
					return;
				}

				// The common version is recomputed only while the link is up. Otherwise mismatch,
				// future flag and common version go back to Normal, false and 0.
				if (GlobalConsts.eLinkStatus.linked == LinkState || GlobalConsts.eLinkStatus.linked_and_aligned == LinkState)
				{
					m_ForwardsCompatibilitySupported = true;

					bool DoWork = false;

					if (!DoWork && (m_ForwardsCompatibilitySupported.ToString() != ""))
					{
						// The common agent version is computed only for real mismatch states.
						// Unknown and Normal keep the previous m_CommonAgentVersion.
						m_ForwardsCompatibility = m_pODUReflectionObj.LinkWorkingMode;

                        if (eMismatch.eMSMUnknown != m_ForwardsCompatibility && eMismatch.eMSMNormal != m_ForwardsCompatibility)
						{
							int ucCommonMajorLinkVersion = m_pODUReflectionObj.CommonMajorLinkVersion;

							if (!DoWork && (ucCommonMajorLinkVersion.ToString() != ""))
							{
								int iCommonMajor = ucCommonMajorLinkVersion;
								int iCommonMinor = m_pODUReflectionObj.CommonMinorLinkVersion;

								if (!DoWork && (iCommonMinor.ToString() != ""))
								{
									int iCommonMinorIn = iCommonMinor;

									bool bRes = CommonAgentVersionsTreatment(iCommonMajor, iCommonMinorIn);
								}
							}
						}
					}
				}
				else
				{
					m_ForwardsCompatibility = eMismatch.eMSMNormal;
					m_CommonFutureAgentVersion = false;
					m_CommonAgentVersion = 0;
				}
			}
			catch (Exception Err)
			{
				ErrorLogger.addToLog(Err.StackTrace, Err.Message);
			}
		}

        public bool IsAccessProduct { get { return m_isAccessProduct; } }

		public SFamilyNames FamilyNames { get { return m_familyNames; } }


		#region TDMBackup
		/// <summary>
		/// Is device support TDM backup
		/// </summary>
		public bool TDMBackupSupported { get { return m_TDMBackupSupported; } }
		#endregion

		#region HSS
		/// <summary>
		/// Is device support HSS
		/// </summary>
		public bool HSSSupported { get { return m_HSSSupported; } }
		#endregion

        #region HSS - Version P2
        /// <summary>
        /// Is device support HSS - Version P2
        /// </summary>
        public bool HSSP2Supported { get { return m_HSSP2Supported; } }
        #endregion

        #region VLAN
        /// <summary>
        /// Is device support VLAN
        /// </summary>
        public bool VLANSupported { get { return m_VLANSupported; } }
        #endregion

		#region FutureProof MIR
		/// <summary>
		/// Is device support FutureProof MIR
		/// </summary>
		public bool MIRSupported { get { return m_MIRSupported; } }
		#endregion

		#region BRS
        /// <summary>
        /// if the unit has the feature and has the HW product name of BRS
        /// </summary>
		public bool BRSSupported { get { return m_BRSSupported && m_isBRSProduct; } }
		#endregion

		#region TDM over JB
		/// <summary>
		/// Is device support ethernet jb
		/// </summary>
		public bool TDMJBSupported { get { return m_TDMJBSupported; } }
		#endregion

        #region IP CONFIGURE+DEFAULTGW
        /// <summary>
        /// Is device support IP CONFIGURE + DEFAULTGW
        /// </summary>
        public bool IPConfigureSupported { get { return m_IPConfigureSupported; } }
        #endregion


        #region VLAN
        /// <summary>
        /// Is device support Link Lock
        /// </summary>
        public bool LinkLockSupported { get { return m_LinkLockSupported; } }
        #endregion

		#region AntennaGain

        public bool AntennaGainSupported
        {
            get
            {
                return m_AntennaGainSupported;
            }
        }

        public bool AntennaGainActive 
        {
            get {
                // The reflector reports antenna-gain support as a number, and only 1 counts as
                // active.
                return m_pODUReflectionObj.AntennaParamsObj.AntennaGainSupported == 1;
            }
        }
        

        public bool AntennaGainExternal 
        {
            get{

                return m_pODUReflectionObj.AntennaParamsObj.AntennaExternal;
            }
        }
        #endregion
		#region TDM TYPE
        /// <summary>
        /// Is HW support TDM types
        /// </summary>
        public bool TdmTypeSupported
        {
            get
            {
                return m_TdmTypeSupported;
            }
        }
        #endregion
		#region TDM TYPE
        /// <summary>
        /// Tells if product belong to high resolution H/W upgrade
        /// </summary>
        public bool IsHighResolution
        {
            get
            {
                return m_isHighResolution;
            }
        }
        #endregion

        #region Central Frequency
        /// <summary>
        /// Is device support Central Frequency
        /// </summary>
        public bool CentralFrequencySupported { get { return m_CentralFrequencySupported; } }
        #endregion

        public GlobalConsts.eUserType UserType { get { return m_userType; } }
        public bool IsFCCDFSProduct { get { return m_isFCCDFSProduct; } }
        /// <summary>
        /// Restricted means a plain user on an FCC/IC DFS product. Installers on the same product
        /// count as admin users instead.
        /// </summary>
        public bool IsFCCRestrictedUser { get { return (m_userType == GlobalConsts.eUserType.User) && m_isFCCDFSProduct; } }
        public bool IsFCCAdminUser { get { return (m_userType == GlobalConsts.eUserType.Installer) && m_isFCCDFSProduct; } }
        public string UrlAddress { get { return m_urlAddress; } }

        #region IDU detection mode
        /// <summary>
        /// Is device support IDU detection mode
        /// </summary>
        public bool IDUDetectionModeSupported { get { return m_IDUDetectionModeSupported; } }
        #endregion

        #region HistoryEvents
        /// <summary>
        /// Is device support HistoryEvents
        /// </summary>
        public bool HistoryEventsSupported { get { return m_HistoryEventsSupported; } }
        #endregion

        #region ComboProducts
        /// <summary>
        /// Is device support ComboProducts
        /// </summary>
        public bool ComboProductsSupported { get { return m_ComboProductsSupported; } }
        #endregion

        public bool SerialNumberSupported { get { return m_serialNumberSupported; } }
        public bool NewRfpSupported { get { return m_newRfpSupported; } }
        public bool OPOSupported { get { return m_OPOSupported; } }
        public bool ComboFreqBandIdSupported { get { return m_ComboFreqBandIdSupported; } }
        public bool AccumulatedUasSupported { get { return m_AccUasSupported; } }
        public bool ChatSupported { get { return m_chatSupported; } }
        public bool SfpSupported { get { return m_SfpSupported; } }
        public bool RingSupported { get { return m_RingSupported; } }
        public bool TelnetSupported { get { return m_TelnetSupported; } }
        public bool GbeSupported { get { return m_gbeSupported; } }

		#region Private
        /// <summary>
        /// get tx power from Reflector
        /// </summary>
        private void getTxPower()
        {
            try
            {
                int txpowe = -1;

                txpowe = m_pODUReflectionObj.TxPowerValue;

                // The reflector reports -50 when there is no Tx power. Any other value counts as
                // enabled, even a negative dBm.
                if (txpowe != -50)
                {
                    m_Enabled = true;
                }
                else
                {
                    m_Enabled = false;
                }

                m_TxPower = txpowe;
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }


        /// <summary>
        /// get p_TxPowerCurrent state from Reflector
        /// </summary>
        private void getCurrentTxPowerState()
        {
            try
            {
                // Treated as supported whenever the reflector's current-power value renders as a
                // non-empty string.
                m_CurrentTxPowerSupported = !(m_pODUReflectionObj.TxPowerCurrentValue.ToString().Equals(string.Empty));
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }

        }



        /// <summary>
        /// get p_BuzzerAdmin state from Reflector
        /// </summary>
        private void getBuzzerAdminState()
        {
            try
            {
                // -1 from the reflector means the unit has no buzzer.
                m_Buzzer = !(m_pODUReflectionObj.BuzzerAdminState == -1);
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        /// <summary>
        /// Get P_ID from Device Reflector
        /// </summary>
        private void getProductID()
        {
            try
            {
                try
                {
                    m_ProductID = m_pODUReflectionObj.ProductID;
                }
                catch (Exception Err)
                {
                    ErrorLogger.addToLog(Err.StackTrace, Err.Message);
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void getLinkStatus()
        {
            try
            {
                if (Link.BasicDataObj != null)
                {
                    m_LinkState = Link.BasicDataObj.LinkStatus;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void GetProductName()
        {
            try
            {
                if (m_pODUReflectionObj.ProductName != null && !m_pODUReflectionObj.ProductName.Equals(string.Empty))
                {
                    m_ProductNameStr = m_pODUReflectionObj.ProductName;
                    m_InventoryName = m_ProductNameStr;
                    m_MaxRange = m_pODUReflectionObj.AirMaxfreq;
                    m_MinRange = m_pODUReflectionObj.AirMinfreq;
                    m_Increment = m_pODUReflectionObj.AirFrequencyResolution;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void IdentifyFccDfsProduct()
        {
            try
            {
                GlobalConsts.eDFSType eDfsType = m_pODUReflectionObj.DFSType;

                // Check if it's one of the FCC DFS types values
                switch (eDfsType)
                {
                    // These three DFS types mark an FCC/IC DFS product. Every other type clears
                    // the flag on each refresh.
                    case GlobalConsts.eDFSType.eDFS_FCC_5794:
                    case GlobalConsts.eDFSType.eDFS_FCC_5725:
                    case GlobalConsts.eDFSType.eDFS_IC_5250:
                        {
                            m_isFCCDFSProduct = true;
                        }
                        break;
                    default:
                        {
                            m_isFCCDFSProduct = false;
                        }
                        break;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        /// <summary>
        /// Must be called before Refresh can do anything, because Refresh skips its work while
        /// there is no reflector. It also subscribes to DataUpdated, which triggers Refresh from
        /// then on.
        /// </summary>
        public void Init(CODUReflectionObj p_pODUReflectionObj, GlobalConsts.eUserType p_userType)
        {
            try
            {
                m_pODUReflectionObj = p_pODUReflectionObj;
                GlobalConsts.eUserType ut = p_userType;
                m_userType = ut;
                AddEvents();
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void m_pODUReflectionObj_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                Refresh();
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        /// <summary>
        /// Indicates whether Refresh process of Device Reflection failed
        /// </summary>
        public bool RefreshFailed
        {
            get
            {
                return m_Failure;
            }
        }

        /// <summary>
        /// Reflect device attribute to his equivalent
        /// </summary>
        public virtual void Refresh()
        {
            try
            {
                if (m_pODUReflectionObj != null)
                {
                    getTxPower();
                    getCurrentTxPowerState();
                    getBuzzerAdminState();
                    getProductID();
                    // Runs after getProductID, so subclasses see the product ID read in this pass.
                    // It also runs before the link, access and BRS checks below, so those checks
                    // cannot be relied on from inside it.
                    setSupportedFeatures();// Should build the Supported Features Struct 
                    // Must run before getForwardCompatibilityState, which decides from LinkState
                    // whether to compute the common agent version or reset it.
                    getLinkStatus();
                    getForwardCompatibilityState();
                    // The access and BRS checks use the product ID read above. When that ID is
                    // empty, both keep the values from the previous refresh.
                    CheckAccessProduct();
                    CheckBRSProduct();
                    CheckHighResolutionProduct();
                    // Runs late so the reflector's product name and frequency limits replace any
                    // range values taken from the INI file. A null or empty reflector name leaves
                    // them untouched.
                    GetProductName();
                    IdentifyFccDfsProduct();
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }


        /// <summary>
        /// Read Info.INI file by product id
        /// </summary>
        public void ReadINI(Info pInfo)
        {
            try
            {
                int iSorted = 0;
                string strRet = null;
                string strKey = m_ProductID;
                //read info.ini by key
                if (!strKey.Equals(string.Empty))
                {
                    // When the reflector has already supplied a product name, none of the INI Tx,
                    // offset and range values are read in this branch. Those values then come from
                    // GetProductName.
                    if (!m_ProductNameStr.Equals(string.Empty))
                    {
                        m_InventoryName = m_ProductNameStr;
                    }
                    else
                    {
                        m_InventoryName = pInfo.GetKey(m_ProductID, 1, true);
                        // A product ID that has no entry in the Info file marks the unit as
                        // unrecognized.
                        if (m_InventoryName == null)
                        {
                            m_unrecognizedProduct = true;
                        }
                        else
                            m_unrecognizedProduct = false;

                        strRet = pInfo.GetKey("Offset", 1, true);
                        // A missing or empty Offset defaults to 0 instead of failing the parse.
                        if ((strRet != null) && (!strRet.Equals("")))
                            m_Offset = int.Parse(strRet);
                        else
                            m_Offset = 0;

                        // Tx limits are read only when a Tx power is already known, so ReadINI has
                        // to run after a Refresh has filled m_TxPower.
                        if (TxPowerSupported())
                        {
                            // Only "+" enables Tx power. Any other value, including a missing key,
                            // disables it.
                            if (pInfo.GetKey("Enabled", 1, true) == "+")
                            {
                                m_Enabled = true;
                                m_MinTX = int.Parse(pInfo.GetKey("MinTX", 1, true));
                                m_MaxTX = int.Parse(pInfo.GetKey("MaxTX", 1, true));
                                m_MaxTX36 = int.Parse(pInfo.GetKey("MaxTX36", 1, true));
                                m_MaxTX48 = int.Parse(pInfo.GetKey("MaxTX48", 1, true));
                            }
                            else
                                m_Enabled = false;
                        }

                        m_Range = pInfo.GetKey("Range", 1, true).Split(new char[] { ',' });
                        m_MaxRange = int.Parse(pInfo.GetKey("High", 1, true));
                        m_MinRange = int.Parse(pInfo.GetKey("Low", 1, true));
                        m_Increment = int.Parse(pInfo.GetKey("Increment", 1, true));

                        m_manualFreqOptionName = pInfo.GetKey("ManualFreqOptionName", 1, true);
                        // Every non-numeric entry in the comma-separated Range list shows the
                        // manual option name instead. For example, with ManualFreqOptionName
                        // "Manual", the list "5740,x,5760" becomes "5740,Manual,5760".
                        if ((m_manualFreqOptionName != null) && (!m_manualFreqOptionName.Equals("")))
                        {
                            for (iSorted = 0; iSorted <= m_Range.GetUpperBound(0); iSorted++)
                            {
                                strRet = m_Range[iSorted];
                                if (strRet != null)
                                    if (!GlobalMethods.IsNumeric(strRet))
                                        m_Range.SetValue(m_manualFreqOptionName, iSorted);
                            }
                        }
                    }

                    // Community strings are read for every known product ID, whether or not a
                    // product name was set.
                    m_readOnlyCommunity = pInfo.GetKey(KEY_READ_COMMUNITY, 1, true);
                    m_readWriteCommunity = pInfo.GetKey(KEY_READ_WRITE_COMMUNITY, 1, true);
                    m_trapCommunity = pInfo.GetKey(KEY_TRAP_COMMUNITY, 1, true);

                    m_familyNames = new SFamilyNames();
                    m_familyNames.Access = pInfo.GetKey("AccessFamilyName", 1, true);
                    m_familyNames.VsAccess = pInfo.GetKey("VSFamilyName", 1, true);
                    m_familyNames.WL1000 = pInfo.GetKey("WL1KFamilyName", 1, true);
                    m_familyNames.EVNELIA2000 = pInfo.GetKey("RW2KFamilyName", 1, true);
                    m_familyNames.GSS = pInfo.GetKey("GSUFamilyName", 1, true);

                    m_urlAddress = pInfo.GetKey("UpdateURL", 1, true);
                }
                else if (strKey.Equals(string.Empty))
                {//this part for bad product
                    //from Info section
                    string strBad = "F58";
                    m_InventoryName = pInfo.GetKey(strBad, 1, true);

                    if (TxPowerSupported())
                    {
                        // Unlike the main branch, this path enables Tx power without checking the
                        // Enabled key.
                        m_Enabled = true;
                        m_Offset = int.Parse(pInfo.GetKey("Offset", 1, true));
                        m_MinTX = int.Parse(pInfo.GetKey("MinTX", 1, true));
                        m_MaxTX = int.Parse(pInfo.GetKey("MaxTX", 1, true));
                        m_MaxTX36 = int.Parse(pInfo.GetKey("MaxTX36", 1, true));
                        m_MaxTX48 = int.Parse(pInfo.GetKey("MaxTX48", 1, true));
                    }
                    m_Range = pInfo.GetKey("Range", 1, true).Split(new char[] { ',' });
                    m_MaxRange = int.Parse(pInfo.GetKey("High", 1, true));
                    m_MinRange = int.Parse(pInfo.GetKey("Low", 1, true));
                    m_Increment = int.Parse(pInfo.GetKey("Increment", 1, true));

                    m_manualFreqOptionName = pInfo.GetKey("ManualFreqOptionName", 1, true);
                    if ((m_manualFreqOptionName != null) && (!m_manualFreqOptionName.Equals("")))
                    {
                        for (iSorted = 0; iSorted <= m_Range.GetUpperBound(0); iSorted++)
                        {
                            strRet = m_Range[iSorted];
                            if (strRet != null)
                                if (!GlobalMethods.IsNumeric(strRet))
                                    m_Range.SetValue(m_manualFreqOptionName, iSorted);
                        }
                    }

                    m_readOnlyCommunity = pInfo.GetKey(KEY_READ_COMMUNITY, 1, true);
                    m_readWriteCommunity = pInfo.GetKey(KEY_READ_WRITE_COMMUNITY, 1, true);
                    m_trapCommunity = pInfo.GetKey(KEY_TRAP_COMMUNITY, 1, true);
                }
                else
                {
                    m_Enabled = false;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        /// <summary>
        /// Read the community strings from the Info file
        /// </summary>
        public void loadInfoFile(Info p_Info)
        {
            // Reloads only the three community strings. A null Info object leaves them unchanged.
            try
            {
                if (p_Info != null)
                {
                    m_readOnlyCommunity = p_Info.GetKey(KEY_READ_COMMUNITY, 1, true);
                    m_readWriteCommunity = p_Info.GetKey(KEY_READ_WRITE_COMMUNITY, 1, true);
                    m_trapCommunity = p_Info.GetKey(KEY_TRAP_COMMUNITY, 1, true);
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void CheckAccessProduct()
        {
            try
            {
                if (string.IsNullOrEmpty(m_ProductID))
                {
                    return;
                }

                // Any product ID that contains "ACC" anywhere counts as an access product.
                if (m_ProductID.IndexOf("ACC") != NOT_FOUND)
                {
                    m_isAccessProduct = true;
                }
                else
                {
                    m_isAccessProduct = false;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void AddEvents()
        {
            try
            {
                m_pODUReflectionObj.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(m_pODUReflectionObj_DataUpdated);
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void RemoveEvents()
        {
            try
            {
                if (m_pODUReflectionObj != null)
                {
                    // A newly created delegate removes the earlier subscription, because delegates
                    // to the same method on the same instance compare equal.
                    m_pODUReflectionObj.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(m_pODUReflectionObj_DataUpdated);
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private void CheckBRSProduct()
        {
            try
            {
                if (string.IsNullOrEmpty(m_ProductID))
                {
                    return;
                }

                // Any product ID that contains "BRS" counts as a BRS product. BRSSupported also
                // requires the BRS feature flag.
                if (m_ProductID.IndexOf("BRS") != NOT_FOUND)
                {
                    m_isBRSProduct = true;
                }
                else
                {
                    m_isBRSProduct = false;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        /// <summary>
        /// Fill the Info.INI members
        /// </summary>
        private void initIniValues()
        {
            try
            {
                // Get Info.INI reference
                m_Ini = new INIClass();

            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

		/// <summary>
		/// Check if the product is has High resolution H/W upgrade
		/// </summary>
        private void CheckHighResolutionProduct()
        {
            try
            {
                // Compares the frequency resolution with 100, reusing the version multiplier
                // constant. A resolution above 100 marks the unit as high resolution.
                if (m_pODUReflectionObj.AirFrequencyResolution > MAJOR_AGENT_VERSION_MULT)
                {
                    m_isHighResolution = true;
                }
                else
                {
                    m_isHighResolution = false;
                }
            }
            catch (Exception Err)
            {
				ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }

        private bool CommonAgentVersionsTreatment(Int32 CommonMajor, Int32 CommonMinor)
        {
            try
            {
                // Packs the common version into one number: major times 100 plus minor. For
                // example, major 5 and minor 12 give 512. The packing is unambiguous only while
                // the minor stays below 100.
                m_CommonAgentVersion = CommonMajor * MAJOR_AGENT_VERSION_MULT + CommonMinor; //The Common Minor must be 0 < x < 99
                // Flags the link as "future" when the packed common version is higher than the
                // last version this reflector knows for that major.
                m_CommonFutureAgentVersion = m_CommonAgentVersion > m_pODUReflectionObj.SupportedFeaturesObj.GetLastSupportedVersion(CommonMajor);
                return true;
            }
            catch (Exception Err)
            {
				ErrorLogger.addToLog(Err.StackTrace, Err.Message);
                return false;
            }
        }

        #endregion

        public bool FutureAgentVersion
        {
            get
            {
                // False when the features object is missing.
                return m_pODUReflectionObj.SupportedFeaturesObj != null && m_pODUReflectionObj.SupportedFeaturesObj.FutureAgentVersion;  
            }
        }
        public bool UnrecognizedProduct
        {
            get
            {
                return m_unrecognizedProduct;
            }
        }

        /// <summary>
        /// Install and configuration stay available for Normal and for the four states that only
        /// offer or recommend an upgrade. Unknown and every state that requires an upgrade return
        /// false.
        /// </summary>
        public bool LinkInstallAndConfigurationAvailable
        {
            get
            {
                switch (ForwardsCompatibility)
                {
                    case eMismatch.eMSMFullCompatibilityRemoteUpgradeAvailable:
                    case eMismatch.eMSMFullCompatibilityLocalUpgradeAvailable:
                    case eMismatch.eMSMRestrictedCompatibilityRemoteUpgradeRecomended:
                    case eMismatch.eMSMRestrictedCompatibilityLocalUpgradeRecomended:
                    case eMismatch.eMSMNormal:
                        {
                            return true;
                        }
                }
                return false;
            }
        }

        /// <summary>
        ///  The structure CProductID.Features  DO NOT have to be GLOBAL since they are always calculated according the role of the device.
        /// </summary>
        /// <param name="LocalMajorMinor"></param>
        /// <param name="RemoteMajorMinor"></param>
        /// <param name="Res"></param>
        /// <returns></returns>
        public bool CommonSupportedFeatures(int LocalMajorMinor, int RemoteMajorMinor, ref Features Res)
        {
            try
            {
                bool bRes1, bRes2;
                Features Feaures1 = new Features();
                Features Feaures2 = new Features();

                // The remote side is evaluated only if the local side succeeded.
                bRes1 = SiteSupportedFeatures(LocalMajorMinor, ref Feaures1); //Gets all the features for the installed Version
                bRes2 = bRes1 && SiteSupportedFeatures(RemoteMajorMinor, ref Feaures2);

                // On failure, Res keeps whatever the caller passed in, and the method returns
                // false.
                if (bRes1 && bRes2)
                {
                    //if the Local and Remote both support a feature then it will be supported
                    Res.AA = Feaures1.AA && Feaures2.AA;
                    Res.Aging = Feaures1.Aging && Feaures2.Aging;
                    Res.ARA = Feaures1.ARA && Feaures2.ARA;
                    Res.BackToFactory = Feaures1.BackToFactory && Feaures2.BackToFactory;
                    Res.CBW = Feaures1.CBW && Feaures2.CBW;
                    Res.CEM = Feaures1.CEM && Feaures2.CEM;
                    Res.CEMFailMode = Feaures1.CEMFailMode && Feaures2.CEMFailMode;
                    Res.Community = Feaures1.Community && Feaures2.Community;
                    Res.DateTimeClock = Feaures1.DateTimeClock && Feaures2.DateTimeClock;
                    Res.DisabledFrequencies = Feaures1.DisabledFrequencies && Feaures2.DisabledFrequencies;
                    Res.EAI = Feaures1.EAI && Feaures2.EAI;
                    Res.EnhancedTxPower = Feaures1.EnhancedTxPower && Feaures2.EnhancedTxPower;
                    Res.ForwardsCompatibility = Feaures1.ForwardsCompatibility && Feaures2.ForwardsCompatibility;
                    Res.IDUE2E1_AL = Feaures1.IDUE2E1_AL && Feaures2.IDUE2E1_AL;
                    Res.LinkDistance = Feaures1.LinkDistance && Feaures2.LinkDistance;
                    Res.linkPassword = Feaures1.linkPassword && Feaures2.linkPassword;
                    Res.PM = Feaures1.PM && Feaures2.PM;
                    Res.rescueApplication = Feaures1.rescueApplication && Feaures2.rescueApplication;
                    Res.TMCC = Feaures1.TMCC && Feaures2.TMCC;
                    Res.TTC = Feaures1.TTC && Feaures2.TTC;
                    Res.HSS = Feaures1.HSS && Feaures2.HSS;
                    Res.TDMBackup = Feaures1.TDMBackup && Feaures2.TDMBackup;
                    Res.BRS = Feaures1.BRS && Feaures2.BRS;
                    Res.IPConfigParams = Feaures1.IPConfigParams && Feaures2.IPConfigParams;
                    Res.HSSP2 = Feaures1.HSSP2 && Feaures2.HSSP2;
                    Res.TDMJB = Feaures1.TDMJB && Feaures2.TDMJB;
                    Res.VLAN = Feaures1.VLAN && Feaures2.VLAN;
                    Res.LinkLock = Feaures1.LinkLock && Feaures2.LinkLock;
                    Res.OPO = Feaures1.OPO && Feaures2.OPO;
                    Res.ComboProducts = Feaures1.ComboProducts && Feaures2.ComboProducts;
                    Res.Spectrum = Feaures1.Spectrum && Feaures2.Spectrum;

                    return true;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
                return false;
            }
            return false;
        }

        #region Public Structures
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes")]
        public struct Features
        {
            public bool Aging;

            public bool Community;

            public bool CEM;

            public bool linkPassword;

            public bool EAI;

            public bool TTC;

            public bool TMCC;

            public bool AA;

            public bool PM;

            public bool DateTimeClock;

            public bool EnhancedTxPower;

            public bool CEMFailMode;

            public bool rescueApplication;

            public bool CBW;

            public bool BackToFactory;

            public bool LinkDistance;

            public bool DisabledFrequencies;

            public bool IDUE2E1_AL;

            public bool ARA;

            public bool ForwardsCompatibility;

            public bool HSS;

            public bool TDMBackup;

            public bool BRS;

            public bool IPConfigParams;

            public bool HSSP2;

            public bool TDMJB;

            public bool VLAN;

            public bool LinkLock;

            public bool AntennaGain;

            public bool TDMType;

            public bool SFP;

            public bool OPO;

            public bool ComboProducts;

            public bool Spectrum;
        }

        /// <summary>
        ///defines available TDM trunks. negetive values saves space since there is no bit operator
        /// </summary>
        public enum eAvailableTrunks
        {
            TDM_Failed = -2,
            TDM_None = -1,
            TDM_0 = 0,
            TDM_0_1 = 1,
            TDM_0_1_2 = 3,
            /// <summary>
            /// Bit values combine into codes: 3 | 8 gives 11, and 11 | 4 gives 15. The negative
            /// values are kept for failure and no trunks.
            /// </summary>
            TDM_0_1_2_4 = TDM_0_1_2 | 0x8,
            TDM_0_1_2_3_4 = TDM_0_1_2_4 | 0x4
        }
        /// <summary>
        /// Forwards Compatibility enum type
        /// </summary>
        public enum eMismatch
        {
            /// <summary>
            /// State Unknown, if the SW does not fill the specific register (WinLink 1000 E04)
            /// </summary>
            eMSMUnknown = 1,
            /// <summary>
            /// Working with full compatibility - will include Site Profile and F-0 version
            /// </summary>
            eMSMNormal = 2,
            /// <summary>
            /// Possible to connect with full compatibility, the remote device has to be upgraded
            /// </summary>
            eMSMFullCompatibilityRemoteUpgradeAvailable = 3,
            /// <summary>
            /// Possible to connect with full compatibility, the local device has to be upgraded
            /// </summary>
            eMSMFullCompatibilityLocalUpgradeAvailable = 4,
            /// <summary>
            /// Possible to connect with restricted compatibility, the remote device should be upgraded
            /// </summary>
            eMSMRestrictedCompatibilityRemoteUpgradeRecomended = 5,
            /// <summary>
            /// Possible to connect with restricted compatibility, the local device should be upgraded
            /// </summary>
            eMSMRestrictedCompatibilityLocalUpgradeRecomended = 6,
            /// <summary>
            /// Link stayed in negotiation state for more then 2 mins - this state can be revealed either if the remote (or Local device) SW has to be upgraded 
            /// </summary>
            eMSMSoftwareUpgradeRemoteUpgradeRequired = 7,
            eMSMSoftwareUpgradeLocalUpgradeRequired = 8,
            /// <summary>
            /// Non-compatible versions - the remote device has to be upgraded, and it is not possible to open similar links to this remote
            /// </summary>
            eMSMVersionsIncompatibilityRemoteUpgradeRequired = 9,
            /// <summary>
            /// Non-compatible versions - the local device has to be upgraded
            /// </summary>
            eMSMVersionsIncompatibilityLocalUpgradeRequired = 10,
            // Names the diagnostics report gives these states (full, restricted, software-upgrade
            // and no compatibility, each with the remote or the local unit to be upgraded).
            eFullComp = eMSMFullCompatibilityRemoteUpgradeAvailable,
            eFullCompWithWarning = eMSMFullCompatibilityLocalUpgradeAvailable,
            eRestrictedComp = eMSMRestrictedCompatibilityRemoteUpgradeRecomended,
            eRestrictedCompWithWarning = eMSMRestrictedCompatibilityLocalUpgradeRecomended,
            eComp_SU = eMSMSoftwareUpgradeRemoteUpgradeRequired,
            eCompWithWarning_SU = eMSMSoftwareUpgradeLocalUpgradeRequired,
            eNOComp = eMSMVersionsIncompatibilityRemoteUpgradeRequired,
            eNOCompWithWarning = eMSMVersionsIncompatibilityLocalUpgradeRequired,
            // 025: the best-effort mismatches.
            eLinkIsMajorBestEffort = 100, eRequiredIsMissingMajorBestEffort = 101
        }
        #endregion


        #region IDisposable Members

        /// <summary>
        /// Release allocated resources (when Dispose() is used as an explicite Dispose method)
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Release allocated resources (when Dispose() is used as an explicite Dispose method)
        /// </summary>
        /// <param name="disposing"></param> Should be equal to true
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                // A second Dispose does nothing.
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        //remove events
                        RemoveEvents();
                        m_Ini = null;
                        m_pODUReflectionObj = null;
                    }                    
                    m_disposed = true;
                }
            }
            catch (Exception Err)
            {
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
        }
        #endregion
    }
}
