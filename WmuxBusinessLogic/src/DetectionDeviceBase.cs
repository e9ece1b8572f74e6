/*
 * Runs device detection as a chain of SNMP query stages. Init fills Queries for the device kind
 * and picks the first stage. Each result set passed to UpdateInternalData goes to a handler that
 * stores values in DataHolder or the runtime settings and sets QueryStage and CommunityType for
 * the next stage. In the base flow, Connection leads to BroadcastIp for a transparent link or
 * straight to MacAddress, BroadcastIp leads to MacAddress, and MacAddress ends detection. Init
 * reads the device kind, which subclass constructors set only after the base constructor has run.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using Caliburn.Micro;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;
    using WmuxDALImpl;

    internal class DetectionDeviceBase
    {
        /// <summary>
        /// Resolved from the IoC container; handlers write ConnectionTypeCpeId into it, and its
        /// IsReadOnlyMode picks which callback ends detection.
        /// </summary>
        protected readonly IRuntimeSettings m_settings = null;
        protected QueriesHelper _queriesHelper;

        #region Properties

        public bool DetectionFinished { get; set; }

        /// <summary>
        /// Starts true and is cleared only just before FinalRequest is invoked.
        /// </summary>
        public bool SnmpRequestRequired { get; set; }

        public string IpAddress { get; set; }

        public string SessionId { get; set; }

        /// <summary>
        /// Stage whose queries come next; Init sets the first one and each handler advances it.
        /// </summary>
        public GlobalConsts.eQueryStages QueryStage { get; set; }

        public DetectionDataHolder DataHolder { get; set; }

        public GlobalConsts.eCommunityType CommunityType { get; set; }

        /// <summary>
        /// Ends detection in read-only mode; the error path of UpdateInternalData also raises it
        /// when set.
        /// </summary>
        public Action DetectionComplited { get; set; }

        /// <summary>
        /// Ends detection instead of DetectionComplited when the settings are not read-only.
        /// </summary>
        public Action FinalRequest { get; set; }

        /// <summary>
        /// Attribute sets grouped by stage; Init passes this instance to the queries helper as it
        /// stands.
        /// </summary>
        public Dictionary<GlobalConsts.eQueryStages,Dictionary<string, CMibAttribute>> Queries { get; set; }
        protected MibDeviceTypes _mibDeviceType;

        #endregion Properties

        /// <summary>
        /// Starts with SnmpRequestRequired true and the point-to-point detection kind; subclasses
        /// set their own type after this runs.
        /// </summary>
        public DetectionDeviceBase(DetectionDataHolder dataHolder, string ipAddress)
        {
            DataHolder = dataHolder;
            IpAddress = ipAddress;
            m_settings = IoC.Get<IRuntimeSettings>();
            SnmpRequestRequired = true;
            _queriesHelper = new DetectionQueriesHelper();
            // The point-to-point units (the detector the older, non-5K products use); the 5K
            // detectors set their own kind after this runs.
            _mibDeviceType = MibDeviceTypes.DetectionOld;

            GlobalMethods.Log("detector created!!!", true);
        }

        #region Public methods

        /// <summary>
        /// Must be called after construction, because FillQueriesWithAttributes uses the device
        /// kind that a subclass constructor sets.
        /// </summary>
        public void Init()
        {
            FillQueriesWithAttributes();
            SessionId = "0";
            CommunityType = GlobalConsts.eCommunityType.Read;
            // The limited broadcast address skips the Connection stage: the link is taken as
            // CT_Irus, and detection starts at BroadcastIp to read the local ODU IP.
            if (IpAddress.Equals("255.255.255.255"))
            {
                QueryStage = GlobalConsts.eQueryStages.BroadcastIp;
                DataHolder.ConnectionType = GlobalConsts.eConnectionTypes.CT_Irus;
            }
            else
            {
                QueryStage = GlobalConsts.eQueryStages.Connection;
            }
        }

        protected virtual void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQueries(Queries, _mibDeviceType, 0, null);
        }

        /// <summary>
        /// Dispatches on the stage the results belong to and ignores any other stage. Any exception
        /// from a handler, or from a callback it invokes, is logged and DetectionComplited is
        /// raised if set. The inner try stops an exception from that callback from escaping.
        /// </summary>
        public virtual void UpdateInternalData(GlobalConsts.eQueryStages eQueryStages,
                                       Dictionary<string, SNMPVariable> results)
        {
            try
            {
                switch (eQueryStages)
                {
                    case GlobalConsts.eQueryStages.Connection:
                        UpdateConnectionType(results);
                        break;
                    case GlobalConsts.eQueryStages.BroadcastIp:
                        UpdateIpAddres(results);
                        
                        break;
                    case GlobalConsts.eQueryStages.MacAddress:
                        UpdateMacAddress(results);
                        break;
                    case GlobalConsts.eQueryStages.OduSetMode:
                        UpdateOduSetMode(results);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                try  
                {
                    if (DetectionComplited != null)
                    {
                        DetectionComplited();
                    }
                }
                catch(Exception e)
                {
                    ErrorLogger.addToLog(e.StackTrace, e.Message);
                }
            }
        }

        /// <summary>
        /// No base stage leads here; subclasses override it to end detection.
        /// </summary>
        protected virtual void UpdateOduSetMode(Dictionary<string, SNMPVariable> results)
        {
            //Nothing to do here...
        }

        /// <summary>
        /// Reads the MAC from the key ending in "1"; a missing or empty value leaves both MAC
        /// fields unchanged. This is the last base stage, so it ends detection.
        /// </summary>
        protected virtual void UpdateMacAddress(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;

            if (TryExtractStringVal(results, MibAttributes.MacAddress + "1", out stringVal))
            {
                DataHolder.MACAddress = stringVal;
                DataHolder.EncryptedMACAddress = GlobalMethods.GetEncryptedString(DataHolder.MACAddress);
            }
            SessionId = SessionId; 

            if (m_settings.IsReadOnlyMode)
            {
                DetectionComplited();
            }
            else
            {
                SnmpRequestRequired = false;
                FinalRequest();
            }
        }

        /// <summary>
        /// Keeps the old LocalOduIpAddress when the value is missing or empty, but still moves on,
        /// so a failed read does not stall detection.
        /// </summary>
        protected virtual void UpdateIpAddres(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;
       
            if (TryExtractStringVal(results, MibAttributes.IpAddress + "0", out stringVal))
            {
                DataHolder.LocalOduIpAddress = stringVal;
            }
            QueryStage = GlobalConsts.eQueryStages.MacAddress;
            CommunityType = GlobalConsts.eCommunityType.Read;
        }

        /// <summary>
        /// A missing or empty value is converted as "-1"; ConnectionTypeCpeId is reset on every
        /// pass.
        /// </summary>
        protected virtual void UpdateConnectionType(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;
            string extractedResult = "-1";
            if (TryExtractStringVal(results, MibAttributes.ConnectionType + "0", out stringVal))
            {
                extractedResult = stringVal;
            } 
            DataHolder.ConnectionType = GlobalMethods.ConvertConnectionValueToType(extractedResult);

            m_settings.ConnectionTypeCpeId = 0;
            
            // A transparent link also gets the PvtIrus community for its BroadcastIp stage.
            if (DataHolder.ConnectionType == GlobalConsts.eConnectionTypes.CT_Transparent)
            {
                //If we are not connected through the CPE broadcast not needed just query the link
                //to obtain the actual ip address.
                QueryStage =  GlobalConsts.eQueryStages.BroadcastIp;
                SessionId = SessionId;
                //set mode to read-CO mode
                CommunityType = GlobalConsts.eCommunityType.PvtIrus; 
            }
            else
            {
                QueryStage = GlobalConsts.eQueryStages.MacAddress;
                SessionId = SessionId;
            }    
        }

        #endregion Public methods

        #region Helper methods
        /// <summary>
        /// Returns true only when the key exists and its value parses as an int. A present but
        /// unparsable value is logged with errMsg or a default message, and a missing key fails
        /// silently. outVal is 0 on failure, e.g. "12a" gives false and 0.
        /// </summary>
        public bool TryExtractIntVal(IDictionary<string, SNMPVariable> results, string keyString, out int outVal, string errMsg = null)
        {
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                int intVal;
                if (int.TryParse(results[keyString].Value, out intVal))
                {
                    outVal = intVal;
                    return true;
                }
                string logMessage = errMsg ?? keyString + " Parsing failed\n";
                ErrorLogger.addToLog(logMessage, GetType().Name, LogLevel.Level_1);
            }
            return false;
        }
        /// <summary>
        /// Same pattern for strings: a present null or empty value is logged, and outVal stays
        /// empty.
        /// </summary>
        public bool TryExtractStringVal(IDictionary<string, SNMPVariable> results, string keyString, out string outVal, string errMsg = null)
        {
            outVal = string.Empty;
            if (results.ContainsKey(keyString))
            {
                if (!String.IsNullOrEmpty(results[keyString].Value))
                {
                    outVal = results[keyString].Value;
                    return true;
                }
                string logMessage = errMsg ?? keyString + " String value is Null or Empty\n";
                ErrorLogger.addToLog(logMessage, GetType().Name, LogLevel.Level_1);
            }
            return false;
        }

        /// <summary>
        /// Unsigned form of TryExtractIntVal; text such as "-5" fails to parse and is logged.
        /// </summary>
        public bool TryExtractUnsignIntVal(IDictionary<string, SNMPVariable> results, string keyString, out uint outVal, string errMsg = null)
        {
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                uint intVal;
                if (uint.TryParse(results[keyString].Value, out intVal))
                {
                    outVal = intVal;
                    return true;
                }
                string logMessage = errMsg ?? keyString + " String value is Null or Empty\n";
                ErrorLogger.addToLog(logMessage, GetType().Name, LogLevel.Level_1);
            }
            return false;
        }
        #endregion
    }
}
