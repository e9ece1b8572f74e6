using System;
using System.Linq;
using System.Text;
using System.Security;
using System.Dynamic;
using System.Management;
using System.Runtime.Serialization;
using WmuxCommonCS;


namespace WmuxCommonCS
{   
    /// <summary>
    /// Holds shared constants and nested types. Other code refers to them through this class, as in
    /// BLConsts.MobilityTypes.
    /// </summary>
    public sealed class BLConsts
    {
        #region MIBs defaults
            /// <summary>
            /// The inclusive index range for history event rows, from 1 to 256.
            /// </summary>
            public const int HISTORY_EVENTS_MIN_INDEX = 1;
            public const int HISTORY_EVENTS_MAX_INDEX = 256;
            
            public const int MAX_NUM_OF_ATTRIBUTES_DEFAULT = 45;
            /// <summary>
            /// This value is also written as the command code of the site-walk throughput start and
            /// stop commands in CpeOperationCmd.ToString, so changing it changes those commands.
            /// </summary>
            public const int MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS = 10;
            public const int MAX_NUM_OF_ATTRIBUTES_LINK_CONFIG_COMP = 6;
            public const int MAX_NUM_OF_ATTRIBUTES_COMBO = 20;
            public const int MAX_NUM_OF_ATTRIBUTES_ADMIN_STATE = 3;
            public const int MAX_NUM_OF_ATTRIBUTES_PM = 15;
            public const int MAX_NUM_OF_ATTRIBUTES_SITE_CONFIG = 25;
            public const int MAX_NUM_OF_ATTRIBUTES_SPECTRUM = 20;
            public const int MAX_NUM_OF_ATTRIBUTES_BTS_MONITOR_COMP = 6;
            public const int MAX_NUM_OF_ATTRIBUTES_REG_CPE_CONF = 30;
			public const int MAX_NUM_OF_ATTRIBUTES_SRV_CATEGORY = 30;
            public const int MAX_NUM_OF_ATTRIBUTES_QUERY_SET = 25;
            public const int MAX_NUM_OF_ATTRIBUTES_LINK_CONFIG = 25;
            public const int MAX_NUM_OF_ATTRIBUTES_POST = 25;
            public const int MAX_NUM_OF_ATTRIBUTES_ASSOCIATED_HSC = 15; //associated hsc record has 6 fields + max k is 8 (could be reduced if needed)
            public const int MAX_NUM_OF_ATTRIBUTES_BRIDGE_TABLE = 30;
			
            public const int MAX_SECONDS_TO_RESTORE_FORGOTTEN_PASSWORD = 120;
            public const int TYPE_INTEGER = 1;
            public const string LINE_DELIMETER = "|";
            public const string OID_DELIMETER = ".";
            public const string BTS_SESSION_ID = "0";
            public const string DEFAULT_MIB_INDEX = "0";
            public const string DEFAULT_MIB_TTABLE = "1";
            
            public const int MAX_RADAR_ON_VALUE = 31;
            public const string LOCAL_SESSION_ID = "0";
            public const string REMOTE_SESSION_ID = "1";
            public const double MAX_ETH_THROUGHPUT_VALUE_MBPS = 450.0;  //ATR project GbE link
            public const double MAX_ETH_THROUGHPUT_NOT_GBE_VALUE_MBPS = 100.0; //Gen18 project
            /// <summary>
            /// Divisor from bits to megabits. For example, 2,500,000 bits / 1,000,000 = 2.5.
            /// </summary>
            public const double BITS_NUM_IN_MBITS = 1000000.0;
            /// <summary>
            /// Divisor from kilobits to megabits. For example, 4,500 kbps / 1,000 = 4.5 Mbps.
            /// </summary>
            public const double KILOBITS_NUM_IN_MBITS = 1000.0;
            public const double MIN_FIXED_REAMINING_RATE_VALUE = 0.0;
            public const int INACTIVE_MODE = 1;
            public const int ACTIVE_MODE = 2;
            public const int WAIT_BETWEEN_REGISTRATIONS = 1000;
			public const string REG_UPDATES_KEY_NAME = "CheckUpdates";
            public const string UPDATES_ENABLED = "Yes";
            public const string UPDATES_DISABLED = "No";

            public const int LAT_RANGE = 89;
            public const int LONG_RANGE = 180;
            public const int ANGLE_RANGE = 360;

            public const Double DEFAULT_CENTER_LATITUDE = 51.47885;
            public const Double DEFAULT_CENTER_LONGITUDE = 0.0106;

            public const string MANUFACTURER = "Manufacturer";
            public const string MODEL_NAME = "ModelName";
            public const string SERIAL_NUMBER = "SerialNumber";
            public const string HARDWARE_REVISION = "HardwareVersion";
            public const string SOFTWARE_REVISION = "SoftwareVersion";
            public const string MAC_ADDRESS = "MACAddress";
            public const string NAME = "Name";
            public const string PRODUCT_ID = "ProductID";
            public const string BULK_VERSION = "BulkVersion";
            public const string PRODUCT_NAME_TITLE = "Product Name";
            public const string LOCATION = "Location";
            public const string GPS_TITLE = "GPS(lat/long)";
            public const string GPS_LAT = "LockedLatitude";
            public const string GPS_LONG = "LockedLongitude";
            public const string SUBNET_MASK = "SubnetMask";
            public const string DEFAULT_GW = "DefaultGateway";
            public const string SYS_UPTIME = "UpTime";
            public const string WIFI = "WiFi";
            public const string WIFI_SUPPORTED = "WiFiSupported";

            public const string GW_CONNECTIVITY_TITLE = "GW connectivity";
            public const string GW_CONNECTIVITY_STATUS = "Status";

            public const string OP_STATE = "OpState";
            public const string ADMIN_STATE = "AdminState";
            public const string TX_STATUS = "RFTxStatus";
            public const string HNB_ID = "HNBIdentifier";
            public const string PLMN_ID = "PLMNID";
            public const string SAC = "SAC";
            public const string LAC = "LACInUse";
            public const string RAC = "RACInUse";
            public const string UARFCNDL = "UARFCNDL";
            public const string PRIMARY_SCRAMBLING_CODE = "PrimaryScramblingCode";
            public const string MAX_UL_TX_POWER = "MaxULTxPower";
            public const string PCPICH_POWER = "PCPICHPower";
        #endregion

            #region struct
                /// <summary>
                /// SNMP target address and credentials for one device. A default instance leaves
                /// every string null and the enums at their zero values. The constructors set the
                /// strings to empty instead.
                /// </summary>
                public struct IpCommunityPair
                {
                    public string 
                        Ip, 
                        Community;
					public string SnmpUserName;
					public string SnmpPassword;
                    public GlobalConsts.AuthenticationMode AuthMode;
                    public GlobalConsts.SnmpMode SnmpMode;
                    public string SerialNumber,
                                  FreqId;
                    public GlobalConsts.eCPUId CpuId;
					public GlobalConsts.SnmpV3PrivacyMode PrivacyMode;
                    public string SectorId;
                    public int ChannelBandwidth;
					
					/// <summary>
					/// IpCommuintyPair C'tor
					/// </summary>
					public IpCommunityPair(string ip, string community, string snmpUserName, string snmpPassword, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode,GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.One)
					{
						// A struct constructor must assign every field before it returns, so the
						// fields not passed in are set to empty or none here.
						Ip = ip;
						Community = community;
						SnmpUserName = snmpUserName;
						SnmpPassword = snmpPassword;
						AuthMode = authMode;
						// When the caller does not pass snmpMode, it is One in this constructor
						// and in the full constructor.
						SnmpMode = snmpMode;
                        SerialNumber = string.Empty;
                        FreqId = string.Empty;
                        CpuId = GlobalConsts.eCPUId.eNone;
						PrivacyMode = privMode;
                        ChannelBandwidth = 0;
                        SectorId = string.Empty;
					}

                    /// <summary>
                    /// Community-only form: no SNMPv3 credentials, and SnmpMode is Undefined rather
                    /// than One.
                    /// </summary>
                    public IpCommunityPair(string ip, string community)
                    {
                        Ip = ip;
                        Community = community;
                        SnmpUserName = string.Empty;
                        SnmpPassword = string.Empty;
                        AuthMode = GlobalConsts.AuthenticationMode.None;
                        SnmpMode = GlobalConsts.SnmpMode.Undefined;
                        SerialNumber = string.Empty;
                        FreqId = string.Empty;
                        CpuId = GlobalConsts.eCPUId.eNone;
                        PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.None;
                        ChannelBandwidth = 0;
                        SectorId = string.Empty;
                    }

                    /// <summary>
                    /// Full form, which also takes the device's serial number, frequency id, CPU
                    /// id, sector and channel bandwidth.
                    /// </summary>
                    public IpCommunityPair(string ip, string community, string snmpUserName, string snmpPassword, 
                                           GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode, 
                                           string serialNumber, string freqId, GlobalConsts.eCPUId cpuId, 
                                           string sectorId, int channelBandwidth, GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.One)
                    {
                        Ip = ip;
                        Community = community;
                        SnmpUserName = snmpUserName;
                        SnmpPassword = snmpPassword;
                        AuthMode = authMode;
                        SnmpMode = snmpMode;
                        SerialNumber = serialNumber;
                        FreqId = freqId;
                        CpuId = cpuId;
                        PrivacyMode = privMode;
                        SectorId = sectorId;
                        ChannelBandwidth = channelBandwidth;
                    }
                }

            /// <summary>
            /// Describes one command to a subscriber unit. ToString turns it into the command text,
            /// and only the fields used by the chosen Operation are read.
            /// </summary>
            public struct CpeOperationCmd
            {
                /// <summary>
                /// Zero is used as the "not set" marker for the MIR and time-slot properties,
                /// because it is the value of a new or default struct.
                /// </summary>
                private const int DEFAULT_MIR_DOWNLINK = 0;
                private const int DEFAULT_MIR_UPLINK = 0;
                /// <summary>
                /// An unset time-slot count, downlink or uplink, is reported as 1 slot.
                /// </summary>
                private const int DEFAULT_NUM_OF_TIME_SLOTS = 1;
                private int _mirDownLink;
                private int _mirUpLink;

                public string SessionID { get; set; }
                public string MacAddress { get; set; }
                public string CpeId { get; set; }
                public GlobalConsts.CpeOperation Operation { get; set; }

                
                public int Parameter { get; set; }
                public int AntTxMode { get; set;}
                public int MirDL 
                {
                    get
                    {
                        // A stored zero reads back as DEFAULT_MIR_DOWNLINK. With that default at
                        // 0, the getter returns the stored value unchanged.
                        if (_mirDownLink == 0)
                        {
                            return DEFAULT_MIR_DOWNLINK;
                        }
                        else
                        {
                            return _mirDownLink;
                        }

                    }
                    set
                    {
                        _mirDownLink = value;
                    }
                }
                public int MirUL 
                {
                    get
                    {
                        // A stored zero reads back as DEFAULT_MIR_UPLINK, which is also 0, so the
                        // stored value comes back unchanged.
                        if (_mirUpLink == 0)
                        {
                            return DEFAULT_MIR_UPLINK;
                        }
                        else
                        {
                            return _mirUpLink;
                        }
                    }
                    set
                    {
                        _mirUpLink = value;
                    }
                }

                private int _numOfTimeSlots;
                public int NumOfTS 
                {
                    get
                    {
                        // Only exactly 0 is replaced by the default of 1. Negative values are
                        // returned and sent as they are.
                        if (_numOfTimeSlots == 0)
                        {
                            return DEFAULT_NUM_OF_TIME_SLOTS;
                        }
                        else
                        {
                            return _numOfTimeSlots;
                        }
                    }
                    set
                    {
                        _numOfTimeSlots = value;
                    }
                }

                private int _numOfTimeSlotsUL;
                public int NumOfTSUL 
                {
                    get
                    {
                        // Same rule as NumOfTS: only exactly 0 is replaced by 1.
                        if (_numOfTimeSlotsUL == 0)
                        {
                            return DEFAULT_NUM_OF_TIME_SLOTS;
                        }
                        else
                        {
                            return _numOfTimeSlotsUL;
                        }
                    }
                    set
                    {
                        _numOfTimeSlotsUL = value;
                    }
                }


                /// <summary>
                /// Identification type codes written after the command code: 1 means a MAC address
                /// follows and 3 means a CPE id follows.
                /// </summary>
                private const int MAC_IDENTIFIKATION = 1;
                private const int CPE_ID_IDENTIFIKATION = 3;
                /// <summary>
                /// Twelve hex zeros, sent in place of a MAC address by the mobile registration
                /// commands.
                /// </summary>
                private const string DEFAULT_MAC_ADDRESS = "000000000000";

                public string Name {get;set;}
                public string Location {get;set;}

                public int Time { get; set; }
                public int FromFreq { get; set; }
                public int ToFreq { get; set; }
                public int FreqStep { get; set; }
                public BLConsts.MobilityTypes MobilityType { get; set; }
                public BLConsts.MobilityLevels MobilityLevel { get; set; }
                public string GeoLocation { get; set; }
                public int ResourcesDl { get; set; }
                public int ResourcesUl { get; set; }
                public BLConsts.HsuResourceTypes HsuResourceType { get; set; }
                public BLConsts.HsuDelaySensitivities DelaySensitivity {get; set;}

                /// <summary>
                /// String representation of the struct
                /// </summary>
                /// <returns>String representation of the struct</returns>
                public override string ToString()
                {
                    // Builds one command as comma-separated fields, with the command code first.
                    // Device-specific commands then give an identification type: 1 means a MAC
                    // address follows and 3 means a CPE id follows. Nothing is escaped, so a comma
                    // inside Name, Location or GeoLocation adds an extra field. A null string
                    // appends nothing, which leaves that field empty.
                    System.Text.StringBuilder retVal = new System.Text.StringBuilder();
                    switch (Operation)
                    {
                        case GlobalConsts.CpeOperation.EvaluationStart:
                        case GlobalConsts.CpeOperation.EvaluationStop:
                            // Start and stop produce the same layout: code 1, identification by
                            // MAC, then Parameter and AntTxMode. The string itself is built only
                            // from the field values.
                            retVal.Append(1).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(Parameter).Append(",")
                                  .Append(AntTxMode.ToString());
                            break;
						case GlobalConsts.CpeOperation.EstimateTput:
                            // Uses the same code 1 and MAC identification as evaluation, but the
                            // last field is Time instead of AntTxMode.
                            retVal.Append(1).Append(",")
                                    .Append(MAC_IDENTIFIKATION).Append(",")
                                    .Append(MacAddress).Append(",")
                                    .Append(Parameter).Append(",")
                                    .Append(Time.ToString()); 
							break;

                        case GlobalConsts.CpeOperation.Registration:
                            // Worked example: MacAddress "00AABBCCDDEE", AntTxMode 1, both MIRs
                            // unset, both slot counts unset, Name "A", Location "B", GeoLocation
                            // null and Parameter 1 give "2,1,00AABBCCDDEE,1,0,0,1,A,B,1,255,1".
                            // The uplink MIR comes before the downlink MIR.
                            retVal.Append(2).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(AntTxMode.ToString()).Append(",")
                                  .Append(MirUL.ToString()).Append(",")
                                  .Append(MirDL.ToString()).Append(",")
                                  .Append(NumOfTS.ToString()).Append(",")
                                  .Append(Name).Append(",")
                                  .Append(Location);

                            // GeoLocation is written only when it is not null, so the string has
                            // one field fewer without it. Every later field then moves one
                            // position to the left.
                            if (GeoLocation != null)
                            {
                                retVal.Append(",").Append(GeoLocation);
                            }
                                  
                            retVal.Append(",").Append(Parameter);
                            // A Parameter of 2 sends CpeId in the next field. Any other value
                            // sends the fixed 255 in its place, so the field count stays the same.
                            if (Parameter == 2)
                            {
                                retVal.Append(",").Append(CpeId);
                            }
                            else
                            {
                                retVal.Append(",").Append(255);

                            }

                            // An unset uplink slot count is written as 1 by the NumOfTSUL getter,
                            // not as 0.
                            retVal.Append(",").Append(NumOfTSUL.ToString());

                            break;

                        case GlobalConsts.CpeOperation.RegistrationGen4:
                            // Same layout as Registration, except that ResourcesDl takes the place
                            // of NumOfTS and ResourcesUl takes the place of NumOfTSUL. Two more
                            // fields follow: the resource type and the delay sensitivity.
                            retVal.Append(2).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(MacAddress).Append(",")
                                .Append(AntTxMode.ToString()).Append(",")
                                .Append(MirUL.ToString()).Append(",")
                                .Append(MirDL.ToString()).Append(",")
                                .Append(ResourcesDl.ToString()).Append(",")
                                .Append(Name).Append(",")
                                .Append(Location);

                            if (GeoLocation != null)
                            {
                                retVal.Append(",").Append(GeoLocation);
                            }
                                  
                            retVal.Append(",").Append(Parameter);

                            if (Parameter == 2)
                            {
                                retVal.Append(",").Append(CpeId);
                            }
                            else
                            {
                                retVal.Append(",").Append(255);
                            }

                            retVal.Append(",").Append(ResourcesUl.ToString());
                            retVal.Append(",").Append((int)HsuResourceType);
                            // The delay sensitivity field is always written as Insensitive, which
                            // is 2, whatever value DelaySensitivity holds.
                            retVal.Append(",").Append((int)HsuDelaySensitivities.Insensitive);

                            break;

                        case GlobalConsts.CpeOperation.UnRegister:
                            // unreg
                            retVal.Append(3);
                            // A null, empty or "-1" CpeId identifies the unit by MAC address, and
                            // any other CpeId identifies it by CPE id. For example, CpeId "7" with
                            // Parameter 0 gives "3,3,7,0", and CpeId "-1" with Parameter 0 gives
                            // "3,1,<MacAddress>,0".
                            if (string.IsNullOrEmpty(CpeId) || CpeId.Equals("-1"))
                            {
                                retVal.Append(",")
                                      .Append(MAC_IDENTIFIKATION).Append(",")
                                      .Append(MacAddress);
                            }
                            else
                            {
                                retVal.Append(",")
                                      .Append(CPE_ID_IDENTIFIKATION).Append(",")
                                      .Append(CpeId);
                            }
                            retVal.Append(",")
                                  .Append(Parameter);
                            break;
                        case GlobalConsts.CpeOperation.LinkSuspend:
                            retVal.Append(4).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(Parameter);
                            break;
                        case GlobalConsts.CpeOperation.CpeReplacement:
                            // Identifies the unit by CPE id and then sends MacAddress. This is the
                            // only command that carries both.
                            retVal.Append(5).Append(",")
                                  .Append(CPE_ID_IDENTIFIKATION).Append(",")
                                  .Append(CpeId).Append(",")
                                  .Append(MacAddress);
                            break;
                        case GlobalConsts.CpeOperation.SpectrumStart:
                            // No unit identification is written, so the scan command holds only
                            // the frequency range and Time. For example, FromFreq 5000, ToFreq
                            // 6000 and Time 60 give "6,5000,6000,60".
                            retVal.Append(6).Append(",")
                                 .Append(FromFreq).Append(",")
                                 .Append(ToFreq).Append(",")
                                 .Append(Time);
                            break;
                        case GlobalConsts.CpeOperation.SpectrumStop:
                            // Stopping the spectrum scan carries no fields after the code.
                            retVal.Append(7);
                            break;
                        case GlobalConsts.CpeOperation.SpectrumStartSingle:
                            // Single-unit form of the spectrum scan: the unit's MAC address comes
                            // before the frequency range and Time.
                            retVal.Append(8).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(FromFreq).Append(",")
                                  .Append(ToFreq).Append(",")
                                  .Append(Time);
                            break;
                        case GlobalConsts.CpeOperation.CpeRegistrationMobile:
                            // The mobile registration never uses MacAddress, MirUL or MirDL. It
                            // always sends the all-zero MAC constant and the 0 default MIRs.
                            // GeoLocation is always given a field, which is left empty when
                            // GeoLocation is null. The field after Parameter is always 255,
                            // because this form carries no CpeId.
                            retVal.Append(9).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(DEFAULT_MAC_ADDRESS).Append(",")
                                .Append(AntTxMode.ToString()).Append(",")
                                .Append(DEFAULT_MIR_UPLINK).Append(",")
                                .Append(DEFAULT_MIR_DOWNLINK).Append(",")
                                .Append(NumOfTS.ToString()).Append(",")
                                .Append(Name).Append(",")
                                .Append(Location).Append(",")
                                .Append(GeoLocation).Append(",")
                                .Append((int)MobilityType).Append(",")
                                .Append((int)MobilityLevel).Append(",")
                                .Append(Parameter).Append("," )
                                .Append(255).Append(",")
                                .Append(NumOfTSUL.ToString());

                            break;
                        case GlobalConsts.CpeOperation.CpeRegistrationMobileGen4:
                            // Mobile counterpart of RegistrationGen4. It uses the fixed MAC and
                            // MIR values of CpeRegistrationMobile, puts ResourcesDl and
                            // ResourcesUl where the time-slot counts go, and always writes
                            // Insensitive, which is 2, as the delay sensitivity.
                            retVal.Append(9).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(DEFAULT_MAC_ADDRESS).Append(",")
                                .Append(AntTxMode.ToString()).Append(",")
                                .Append(DEFAULT_MIR_UPLINK).Append(",")
                                .Append(DEFAULT_MIR_DOWNLINK).Append(",")
                                .Append(ResourcesDl.ToString()).Append(",")
                                .Append(Name).Append(",")
                                .Append(Location).Append(",")
                                .Append(GeoLocation).Append(",")
                                .Append((int)MobilityType).Append(",")
                                .Append((int)MobilityLevel).Append(",")
                                .Append(Parameter).Append(",")
                                .Append(255).Append(",")
                                .Append(ResourcesUl.ToString()).Append(",")
                                .Append((int)HsuResourceType).Append(",")
                                .Append((int)HsuDelaySensitivities.Insensitive);
                            break;

                        case GlobalConsts.CpeOperation.StartSiteWalkTputTest:
                            // The command code written here is the value of
                            // MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS, which is 10. Changing that
                            // constant also changes this command and the stop command below. The
                            // next field is 1 for start and 2 for stop.
                            retVal.Append(MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS).Append(",")
                                .Append(1).Append(",")
                                .Append(Time).Append(",")
                                .Append(FromFreq).Append(",")
                                .Append(ToFreq).Append(",")
                                .Append(FreqStep);
                            break;
                        case GlobalConsts.CpeOperation.StopSiteWalkTputTest:
                            retVal.Append(MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS).Append(",")
                                .Append(2);
                            break;
                        case GlobalConsts.CpeOperation.AuthorizateNow:
                            retVal.Append(11).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(MacAddress);
                            break;
                        case GlobalConsts.CpeOperation.UnRegisterAndSuspend:
                            retVal.Append(12);
                            // Uses the same MAC-or-CPE-id choice as UnRegister, then adds
                            // Parameter and Time. For example, CpeId null, Parameter 1 and Time 30
                            // give "12,1,<MacAddress>,1,30".
                            if (string.IsNullOrEmpty(CpeId) || CpeId.Equals("-1"))
                            {
                                retVal.Append(",")
                                      .Append(MAC_IDENTIFIKATION).Append(",")
                                      .Append(MacAddress);
                            }
                            else
                            {
                                retVal.Append(",")
                                      .Append(CPE_ID_IDENTIFIKATION).Append(",")
                                      .Append(CpeId);
                            }
                            retVal.Append(",")
                                .Append(Parameter).Append(",").Append(Time);
                            break;
                        case GlobalConsts.CpeOperation.EvaluationStartRemote:
                        case GlobalConsts.CpeOperation.EvaluationStopRemote:
                            // The remote forms carry no unit identification, only Parameter and
                            // AntTxMode.
                            retVal.Append(101).Append(",");
                            retVal.Append(Parameter).Append(",")
                                .Append(AntTxMode.ToString());
                            break;
                        case GlobalConsts.CpeOperation.DfsAndAcsDisable:
                            retVal.Append(102).Append(",");
                            retVal.Append(Parameter);
                            break;
                        case GlobalConsts.CpeOperation.HsuInstallationConfirmation:
                            // Written as a string, but it produces the same text as appending the
                            // number 103.
                            retVal.Append("103");
                            break;
                        case GlobalConsts.CpeOperation.UpdateResources:
                            // Here the resource type comes before the downlink and uplink amounts.
                            // In the Gen4 registrations the resource type comes after them.
                            retVal.Append(13).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(MacAddress).Append(",")
                                .Append((int)HsuResourceType).Append(",")
                                .Append(ResourcesDl.ToString()).Append(",")
                                .Append(ResourcesUl.ToString());
                            break;
                        default:
                            // An operation with no case here yields an empty string, not an
                            // exception, so a caller can check for empty.
                            return string.Empty;
                    }

                    return retVal.ToString();
                }
            }

            /// <summary>
            /// Serialized with DataContractSerializer through the private fields, under the member
            /// names "Title" and "Serial". The fields can be renamed without effect, but changing
            /// those Name values breaks reading data written earlier.
            /// </summary>
            [DataContractAttribute]
            public class SpectrumChartsStorage
            {
                /// <summary>
                /// The data member name, not the field name, is what appears in the serialized
                /// data.
                /// </summary>
                [System.Runtime.Serialization.DataMemberAttribute(Name = "Title")]
                private string _title;

                [System.Runtime.Serialization.DataMemberAttribute(Name = "Serial")]
                private string _serial;

                public string Title
                {
                    get { return _title; }
                    set { _title = value; }
                }

                public string Serial
                {
                    get { return _serial; }
                    set { _serial = value; }
                }
            }

            public class SnmpcDeviceData
            {
                public GlobalConsts.eProjectType ProjectType { get; set; }
                public string IpAddress { get; set; }
                public string Name { get; set; }
                public string Location { get; set; }
                public string Password { get; set; }
                public string Community { get; set; }
                public bool IsValid { get; set; }
				/// <summary>
				/// This is a reference-type property, so it stays null until it is set.
				/// </summary>
				public SnmpcAccessParams SnmpcAccessParams { get; set; }
            }

			public class SnmpcAccessParams
			{
				public GlobalConsts.SnmpMode SnmpWorkingMode { get; set; }
				public string ReadCommunity { get; set; }
				public string ReadWriteCommunity { get; set; }
				public string V3ContextName { get; set; }
				public string V3ReadSecurityName { get; set; }
				public string V3WriteSecurityName { get; set; }
				public string V3AuthPassword { get; set; }
				public string V3PrivPassword { get; set; }
			}

            public struct SComboInfo
            {
                public string Id;
                public string Description;
                public string InstallFreq;
                public bool AdminState;
                public eComboSwitchOperations SwitchOperation;
                public string FreqId;
            }

            public struct SSpectrumData
            {
                public int Index;
                public double SpecFrequency;
                public bool SpecIsScanned;
                public double SpecScannedTimeStamp;
                public double SpecLastNfAntA;
                public double SpecLastNfAntB;
                public double SpecAvgNfAntA;
                public double SpecAvgNfAntB;
                public double SpecMaxNfAntA;
                public double SpecMaxNfAntB;
                public bool SpecIsCAC;
                public string SpecCACTimeStamp;
                public bool SpecIsRadarDetected;
                public string SpecRadarTimeStamp;
                public bool SpecDfsAvailable;
            }

            public struct STdmParameters1000
            {
                public int TxClockAvailable;
                public int TxClockActual;
                public int TxClockDesired;
                public int MasterClockAvailable;
                public int MasterClockActual;
                public int MasterClockDesired;
            }
            #endregion

            #region Enumerations

            /// <summary>
			/// Types of working modes for negotiation between IDU and ODUs
			/// </summary>
			public enum WorkingModes : int
			{
				/// <summary>
				/// Uninitialized working mode
				/// </summary>
				Unknown = 0x00,
				/// <summary>
				/// Normal working mode
				/// </summary>
				Normal = 0x01,
				/// <summary>
				/// full compatibility with remote user software upgrade is available
				/// </summary>
				FullCompatibilityRemoteUpgradeAvailable = 0x02,
				/// <summary>
				/// full compatibility with local user software upgrade is available
				/// </summary>
				FullCompatibilityLocalUpgradeAvailable = 0x03,
				/// <summary>
				/// restricted compatibility and remote user software upgrade is recomended
				/// </summary>
				RestrictedCompatibilityRemoteUpgradeRecomended = 0x04,
				/// <summary>
				/// restricted compatibility and local user software upgrade is recomended
				/// </summary>
				RestrictedCompatibilityLocalUpgradeRecomended = 0x05,
				/// <summary>
				/// Versions incompatibility and remote user software upgrade is required, software upgrade from remote station is required
				/// </summary>
				SoftwareUpgradeRemoteUpgradeRequired = 0x06,
				/// <summary>
				/// Versions incompatibility and local user software upgrade is required, software upgrade in local station is required
				/// </summary>
				SoftwareUpgradeLocalUpgradeRequired = 0x07,
				/// <summary>
				/// Major versions id different and remote user software upgrade is required, software upgrade in remote station is required
				/// </summary>
				VersionsIncompatibilityRemoteUpgradeRequired = 0x08,
				/// <summary>
				/// Major versions id different and local user software upgrade is required, software upgrade in local station is required
				/// </summary>
				VersionsIncompatibilityLocalUpgradeRequired = 0x09,

			}


            public enum eMpScheduleActions : int
            {
                eBtsChanges = 0,
                eCpeChanges = 1,
                eSyncChanges = 2,
                eSetBroadcast = 3,
                eMonitor = 4,
                eConfigMonitor = 5,
                eMonitorFile = 6,
                eMonitorFileForDiagnostic = 7,
                eUpdatesFirst = 8,
                eUpdates = 9,
                eUtilizationFile = 10,
                eUtilizationFileDiagnostic = 11,
                ProjectDetection = 12,
                TputPolling = 13,
                SurveyorMonitor = 14,
                savFwuWaitForReconnecting = 15,
                savFwuWaitForCliResponding = 16,
                savFwuReleaseValidation = 17,
                AlignmentMonitor = 18,
                AlignmentAnglePolling = 19,
                AlignmentFixation = 20,
                AlignmentMeasuringPolling = 21,
                AlignmentUnstableAnt = 22,
                StabilizeAntenna = 23,
                SyncTimeOut = 24,
                DfsAndAcsDisable = 25,
                FtaTryToConnectToServer = 26,
                FtaTryToConnectToDevice = 27,
                WifiWarning = 28,
                BtsRemoteChanges = 29,
                ulcSwuValidatingFile = 30,
                ulcSwuUpgrading = 31,
                ulcSwuBackuping = 32,
                ulcSwuDeletingFile = 33,
                ulcSwuStatus = 34,
                ulcSwuTransferring = 35,
                ulcSwuRestoring = 36,
                RenewRadiusSession = 37,
                ulcSwuHttpTransferring = 38,
                ulcSwuValidatingFileTwoStep = 39,
                swuVxWorks2LinuxUpgrading = 40,
                swuVxWorks2LinuxUpgradingStatus = 41,
                RadiusAuthenticationAccess = 42,
                ulcSwuDeletingFileCancelRestore = 43,
                eMonitorStatic = 44
            }

            public enum eComboSwitchOperations : int
            {
                eNormalSwitch = 1,
                eDfsSwitch = 2,
                eHighResolutionSwitch = 3
            }

            public enum eIDUType : int
            {
                None = -1,
                eIduE = 0,
                eIduD = 1,
                eIduC = 2,
                eIduR = 3,
                eIduMC = 4
            }

            public enum eLineInterface : int
            {
                balanced    = 1,
                unbalanced  = 2
            }

            public enum eLineImpedance : int
            {
                standart    = 1,
                nonStandart = 2
            }

            /// <summary>
            ///  <B> Types of operation states </B>
            /// 
            /// INACTIVE in ACTIVE requiremnt 
            /// </summary>
            public enum eBtsStates:int 
            {
                bitFailed = 2,
                inactive = 3,
                spectrum = 4,
                scanning = 5,
                cac = 6,
                transceiving = 7,
                standby = 8,
                unreachable = 9,
                failure = 13
            }

            public enum eMPBLInterrupts : int
            {
                EmptyInterrupt = 0x00,
                HistoryEventsCounter = 0x01,
                HistoryEventsTable = 0x02,
                BtsWizardInterrupt = 0x03,
                SetManagementInterrupt = 0x04,
                SetSystemInterrupt = 0x05,
                SetFreqAndChannel = 0x06,
                SetReset = 0x07,
                SetAntennaIterrupt = 0x08,
                SetBTSActivation = 0x09,
                SetCpeConfigString = 10,
                CpeRegistration = 11,
                SetResync = 12,
                SiteConfigInterrupt = 13,
                PortConnections = 14,
                BackToFactoryDefaults = 15,
                NtpDateAndTime = 16,
                SetLinkPassword = 17,
                SetCpeCapacity = 18,
                SetReadWriteCommunity = 19, 
                SetTrapCommunity = 20, 
                SetReadOnlyCommunity = 21,
                TrapDestinationIp = 22,
                SetDateAndTimeInterrupt = 23,
			    ComboBandsData = 24,
                CompressBandData = 25,
                ExtendBandData = 26,
                SetBand = 27,
                SetEthernetParams = 28,
                CheckUpdates     = 29,
                ActivationKey    = 30,
                SetSiteConfigData = 31,
				SetRadius         = 32,
				PerfMonDataDayAir = 33,
				PerfMonDataIntervalAir = 34,
				PerfMonDataCurrentAir = 35,
				PerfMonDataCurrentLan1 = 36,
				PerfMonDataIntervalLan1 = 37,
				PerfMonDataDayLan1 = 38,
				PerfMonDataDayLan2 = 39,
				PerfMonDataIntervalLan2 = 40,
				PerfMonDataCurrentLan2 = 41,
				PerfMonDataDayRemote = 42,
				PerfMonDataCurrentRemote = 43,
				PerfMonDataIntervalRemote = 44,
				PerfMonThresholds = 45,
				PerfMonThresholdsRemote = 46,
				SetThresholds = 47,
				VlanConfiguration = 48,
                Activealarms  = 49,
                QosConfiguration   = 50,
				SpectrumView = 51,
				SpectrumViewUpdate = 52,
				MinMaxSpectrumFreq = 53,
                GeoInformation = 54,
                CpeGeoLocationInHbs = 55,
                MobilityCpeIds = 56,
                MobilityLevelsStructure = 57,
                ChangeBandCommandStr = 58,
                SysDecription = 59,
                FixRegisteredIndicies = 60,
                SetDeviceTypeState = 61,
                PtpServiceConfig = 62,
                RestoreValidation = 63,
                GeneralCookie = 64,
                SetSecurityChanges = 65,
                GpsDataRequest = 66,
                EhssHsmAssociatedHscsNumber = 67,
                EhssHsmAssociatedHscs = 68,
                EhssDiscoveryTableNumber = 69,
                EhssDiscoveryTable = 70,
                Alignment = 71, 
                AlignmentMeasuringPolling = 72,
                AlignmentFinalData = 73,
                ChannelBandwidthInitData = 74,
                PreCommission = 75,
                RemoteCommand = 76,
                BandMismatch = 77,
                MonitorChangesCounterRemote = 78,
                SetSingleHsuMode = 79,
                FreqIdSubBandData = 80,
                HsuCategories = 81,
                InstallationConfirmation = 82,
                SetServiceCategories = 83,
                AutomaticRealignment = 84,
                LicensesTable = 85,
                NumOfLicenses = 86,
                SetAutoRealignment = 87,
                UlcSwuStatus = 88,
                CurrentRegisterConfig = 89,
                RadiusAuthentication = 90,
                SetIGMP = 91,
                UpdateUpTime = 92,
                LqdData = 93,
                SwuOtp = 94,
                BridgeTableEntriesCounter = 95,
                BridgeTable = 96,
                RadiusAuthenticationAccess = 97,
                UserAccessManagement = 98,
                InitialSysDescription = 99,
                LocalConnectionMode = 100
            };

            public enum ResyncType
            {
                Undefined = 0,
                PartialResync = 1,
                FullResync = 2
            }

            /// <summary>
            /// <B>Types of object fields</B> 
            /// </summary>
            public enum eObjFields
            {
              /// <summary>
              /// AgentVersion w/o rev 
              /// </summary>
                eMajorAgentVersion = 1, 
              /// <summary>
              /// ProductId that comes from agent 
              /// </summary>
                eProductID = 2, 
              /// <summary>
              /// AgentVersion w rev 
              /// </summary>
                eMinorAgentVersion = 3, 
              /// <summary>
              /// radio link status, <vendorink status numeric representation>|<radio link status text> 
              /// </summary>
                eLinkStatus = 4, 
              /// <summary>
              /// radio link name 
              /// </summary>
                eLinkName = 5, 
              /// <summary>
              /// SSID-radio link identifier 
              /// </summary>
                eSSID = 6, 
              /// <summary>
              /// (bts/cpe) BTS or CPE 
              /// </summary>
                eODUProductType = 7, 
                eIDUProductType = 8, 
              /// <summary>
              /// Site name 
              /// </summary>
                eSiteName = 9, 
              /// <summary>
              /// nIP address 
              /// </summary>
                eIPAddress = 10, 
              /// <summary>
              /// Default gateway 
              /// </summary>
                eDefaulGateway = 11, 
              /// <summary>
              /// Subnet mask 
              /// </summary>
                eSubnetmask = 12, 
              /// <summary>
              /// IPv6 Address 
              /// </summary>
                eIPv6Address = 13, 
              /// <summary>
              /// Default IPv6 gateway 
              /// </summary>
                eIPv6DefaulGateway = 14,                
              /// <summary>
              /// IPv6 Subnet-Prefix 
              /// </summary>
                eIPv6SubnetPrefix = 15, 
              /// <summary>
              /// IPv6 Trap host destination 
              /// </summary>
                eIPv6TrapDestination = 16, 
              /// <summary>
              /// IPv4 or IPv6 or both 
              /// </summary>
                eIPStackMode = 17, 
              /// <summary>
              /// SNMP trap destination, host IP to send SNMP traps to 
              /// </summary>
                eTrapDestination = 18, 
                TrapCommunity = 19, 
              /// <summary>
              /// ID management supported services 
              /// </summary>
                eIDUServices = 20, 
              /// <summary>
              /// Air freq 
              /// </summary>
                eAirFrequency = 21, 
              /// <summary>
              /// Last/Current link rate 
              /// </summary>
                eCurrentRate = 22,
              /// <summary>
              /// Center frequency is kHz, (BTS _AirFreqKHz - customer frequncey, CPE - actual frequecy )
              /// </summary>
                eCurrentFrequency = 23,  
              /// <summary>
              /// (BTS/CPE - master/slave) 
              /// </summary>
                eLinkWorkingMode = 24, 
              /// <summary>
              /// Major common link version 
              /// </summary>
                eCommonMajorLinkVersion = 25, 
              /// <summary>
              /// Minor common link version 
              /// </summary>
                eCommonMinorLinkVersion = 26,   
              /// <summary>
              /// max trunks number, depends on ODU type (BTS - max value for rate, CPE - type of ODU + max able value till the 1.X.X version)  
              /// </summary>
                eAvailableTrunks = 27,  
              /// <summary>
              /// mounted trunk number of ODU, (alive trunks, used for throughput calculation/channel bandwidth) 
              /// </summary> 
                eActiveTrunks = 28, 
              /// <summary>
              /// RX Power 
              /// </summary>
                eRXPower = 29,
                eTotalFrames = 30, 
                eBadFrames = 31, 
                ePortInBytes = 32, 
                ePortOutBytes = 33, 
                ePortInFrames = 34, 
                ePortOutFrames = 35, 
                eTDMLineStatus = 36, 
                eTDMCurrentDrops = 37, 
                eCurrentCBW = 38, 
                eDesiredRateIndex = 39, 
                eCurrentRateIndex = 40,
              /// <summary>
              /// BtsMaxMcs is the max mcs that BTS can support. BTS request from CPE to do not send MCSs bigger then is. 
              /// </summary>
                eAvailableRateIndex = 41, 
                eChannelBandwidths = 42, 
                eRadioFrameDuration = 43, 
                eMaxTxPower = 44, 
                eMinTxPower = 45, 
              /// <summary>
              /// Current TX power may be different from max TX power supported by device. 
              /// </summary>
                eTxPowerValue = 46, 
                eTxPowerCurrentValue = 47, 
                eTxPowerEnabled = 48, 
                ePossibleServicesIndex = 49, 
                ePossibleServicesTdmServices = 50, 
                ePossibleServicesEthServices = 51, 
                ePossibleServicesRemainingRate = 52, 
                ePossibleServicesRemainingRateEDO = 53, 
                ePossibleServicesTrunkCost = 54, 
              /// <summary>
              /// TDM quality, 8 timeslots    
              /// </summary>
                eARARemoteTDMQuality = 55, 
              /// <summary>
              /// TDM quality, trunkNumber timeslots
              /// </summary>
                eARARemoteTDMEvalQuality = 56,  
              /// <summary>
              /// ETH throuput (Evaluator info) 
              /// </summary>
                eARAEthTroughput = 57,   
              /// <summary>
              /// TDM service, TdmSrvStateAllow, TdmSrvStateNotAllow, TdmSrvEvalRunning, TdmSrvEvalSucceeded, TdmSrvEvalFailureLocation, TdmSrvEvalFailureRemote
              /// </summary>                           
                eARATDMSrvEval = 58,      
                eARAPossibleServicesIndex = 59, 
                eARAPossibleServicesState = 60, 
                eARAPossibleServicesMinRate = 61,
                eARAPossibleServicesMaxRate = 62,
                eARAEthActive = 63, 
                eARAEthAvailable = 64, 
              /// <summary>
              /// Link distance 
              /// </summary>
                eLinkDistance = 65, 
              /// <summary>
              /// air configuration: master/slave on radio link (eBtsLinkWorking , eCpeLinkWorking ) 
              /// </summary>
                eAirMasterSlave = 66, 
                eHSSCurrentOperState = 67,
              /// <summary>
              /// Hss state (valid, invalid) 
              /// </summary>
                eHSSDesiredOperState = 68, 
              /// <summary>
              /// synch status (clock is synched/not synched yet) 
              /// </summary>
                eHSSSynchStatus = 69, 
                eHSSExtPulsesDetectionStatus = 70, 
              /// <summary>
              /// HSSDefinitions::eHSSExtPulseType_3_3_Frame/HSSDefinitions::eHSSExtPulseType_10ms_3_3_Frame 
              /// </summary>
                eHSSExtPulseType = 71, 
              /// <summary>
              /// Active Service Modes 
              /// </summary>
                eSrvMode = 72, 
                eMaxEthInfoRate = 73, 
              /// <summary>
              /// TDM backup mode, 1+0/P2P 
              /// </summary>
                eTDMBackupMode = 74, 
              /// <summary>
              /// TDM backup current link, master/slave
              /// </summary>
                eTDMBackupCurrentActiveLink = 75, 
              /// <summary>
              /// freq resolution 
              /// </summary>
                eAirFrequencyResolution = 76, 
                eGeneralCookie = 77, 
                eBuzzerAdminState = 78, 
                eReadCommunity = 79, 
              /// <summary>
              /// num of active (plugged in) LAN ports 
              /// </summary>
                eNumOfLanPorts = 80, 
              /// <summary>
              ///  num of ethernet port on BTS
              /// </summary>
                eNumOfEthPorts = 81, 
                eHSSDesiredExtPulseType = 82, 
              /// <summary>
              /// reason why CPE is off (should be zero on CPE side)
              /// </summary>
                eARAPossibleServicesReason = 83, 
                eDesiredTrunks = 84, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for eth rfps on timeout value on cbw 5  
              /// </summary>
                eHSSRfpEthCBW5 = 85, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for tdm rfps on timeout value on cbw 5
              /// </summary>
                eHSSRfpTdmCBW5 = 86, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for eth rfps on timeout value on cbw 10
              /// </summary>
                eHSSRfpEthCBW10 = 87, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for eth rfps on timeout value on tdm 10
              /// </summary>
                eHSSRfpTdmCBW10 = 88, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for eth rfps on timeout value on cbw 20
              /// </summary>
                eHSSRfpEthCBW20 = 89, 
              /// <summary>
              /// non exists under mp mib list - bloc new RFPs, defined for tdm rfps on timeout value on cbw 20
              /// </summary>
                eHSSRfpTdmCBW20 = 90, 
                eAirMinFrequency = 91, 
                eAirMaxFrequency = 92, 
                eTDMJBSize = 93, 
                eTDMJBDefaultSize = 94, 
                eTDMJBMinSize = 95, 
                eTDMJBMaxSize = 96, 
                eTDMJBEval = 97, 
                eVLANId = 98, 
                eVLANPriority = 99, 
              /// <summary>
              /// TDM type, full or fractional 
              /// </summary>
                eTDMType = 100, 
                eTDMTypeEval = 101, 
              /// <summary>
              /// TDM clock synchronization table 
              /// </summary>
                eTXClockTable = 102, 
                eTXClockAvailableState = 103, 
              /// <summary>
              /// TDM Line Coding 
              /// </summary>
                eTDMLineCoding = 104, 
                eResynch = 105, 
                eTDMLoopback = 106, 
                eIDUHWRev = 107, 
                eIDUSWRev = 108, 
                eODUHWRev = 109, 
                eODUSWRev = 110, 
                eLinkLock = 111, 
              /// <summary>
              /// awr in 8bit mode on BTS 
              /// </summary>
                eTDMCurrentBlocks = 112, 
                eAntennaGain = 113, 
                eFeederLoss = 114, 
                eMaxEIRP = 115, 
              /// <summary>
              /// for reg&antenna gain supported
              /// </summary> 
                eMaxAntennaGain = 116, 
              /// <summary>
              /// for reg&antenna gain supported 
              /// </summary>
                eMinAntennaGain = 117, 
              /// <summary>
              /// that should be the correct values 
              /// </summary>
                eCalcMaxAntennaGain = 118, 
                eAntennaGainSupported = 119, 
                eChangesCounter = 120, 
                eTotalTxPower = 121, 
                eAntennaType = 122, 
                eRSSBalance = 123, 
                eSYSObjectId = 124, 
              /// <summary>
              /// ODU serial num in the N9000 64824001000<001> format!!
              /// </summary>
                eODUSerialNumber = 125, 
              /// <summary>
              /// IDU serial num in the N9000 64824001000<001> format!!
              /// </summary>
                eIDUSerialNumber = 126, 
              /// <summary>
              /// number of CPEs which can be registered in BTS. (Available: not all odu capacity may be used)
              /// </summary>
                eAvailableTrunksT1 = 127, 
                eTDMLineStatusStr = 128, 
                eOduMacAddress = 129, 
                eNumOfSfpPorts = 130, 
                eSfpProperties = 131,
                eChannelsOperState =132, 
                eChannelsAvail = 133, 
                eChannelsDefaultFreq = 134, 
                eNumOfChannels = 135, 
                eChannelsAdminState = 136, 
                eInstallFreqAndCBW = 137, 
              /// <summary>
              /// all sku fileds separated by :: in file & in table 
              /// </summary>
                eProductName = 138, 
              /// <summary>
              /// optional dfs types
              /// </summary>
                eDFSType = 139, 
                eDfsState = 140,
              /// <summary>
              /// ACS is irelevant to BOSS/Surveyor project type, ACS is irelevant to CPE  and BOSS project
              /// non exists under mp mib list
              /// </summary>
                eAcsState = 141, 
                eTDMCurrentBlocksHigh = 142, 
                eIduMountedTrunks = 143, 
                eIduLicensedTrunks = 144, 
              /// <summary>
              /// non exists under mp mib list
              /// </summary>
                eOduSetMode = 145, 
                eOduCmbBandNumber = 146, 
              /// <summary>
              /// non exists under mp mib list
              /// </summary>
                eOduCmbSwitchBand =147, 
                eOduCmbBandId = 148, 
                eOduCmbBandInstallFreq = 149, 
                eOduCmbBandAdminState = 150, 
                eOduCmbBandInstallationAllowed = 151, 
                eOduCmbBandDesc = 152, 
                eOduLicenseKey = 153, 
              /// <summary>
              /// Support creation of detection containers
              /// eODUIDUDetectionModeDisable, eODUIDUDetectionModeWithIdu, eODUIDUDetectionModeWithoutIdu 
              /// </summary>
                eODUIDUDetectionMode = 154, 
                eIduOpoSupport = 155, 
                eIduOpoDesiredMode = 156, 
                eIduOpoOperStatus = 157, 
                eHistoryEventsCounter = 158, 
                eHistoryEventsSeverity = 159, 
                eHistoryEventsTime = 160, 
                eHistoryEventsText = 161, 
                eHistoryEventsIfIndex = 162, 
                eReset = 163, 
                eIfIndex = 164, 
                eIfDesc = 165, 
                eCapacityDirection = 166, 
                eMaxMir = 167, 
                eTDMBackupLinkMode = 168, 
                eHSSRfpTableStr = 169, 
                eSpecOperState = 170, 
                eRxPowerAntB = 171, 
                eSpecFrequency = 172, 
                eSpecScanned = 173, 
                eSpecTimestamp = 174, 
                eSpecLastAntA = 175, 
                eSpecLastAntB = 176, 
                eSpecAvgAntA = 177, 
                eSpecAvgAntB = 178, 
                eSpecMaxAntA = 179, 
                eSpecMaxAntB = 180, 
                eSpecCaced = 181, 
                eSpecCacTimestamp = 182, 
                eSpecRadarDetected = 183, 
                eSpecRadarTimestamp = 184, 
                eSpecAvailable = 185, 
                eSpecSysUpTime = 186, 
                eRxPowerAntA = 187, 
				eSpecNumOfChannels = 188,
                eAtddDesired = 189, 
                eAtddCurrent = 190, 
                eAtddMin = 191, 
                eAtddMax = 192, 
                eAntTxMode = 193, 
                eAntConfigStatus = 194, 
                eFrameFillmode = 195, 
                eTdmTxClockActual = 196, 
                eTdmTxClockDesired = 197, 
                eTdmMasterClockAvailable = 198, 
                eTdmMasterClockActual = 199, 
                eTdmMasterClockDesired = 200, 
                eOduBridgeConfig = 201,
                eOduCmbFreqBandId = 202,
                /// <summary>
                /// Members without an explicit value take the previous value plus one. This run
                /// covers 203 to 210 and meets eSiteSysDescription at 211. Each later explicit
                /// value, up to 349, matches the length of the run before it. C# allows two names
                /// to share a value, so a member added inside a run would give two names the same
                /// number without any compile error.
                /// </summary>
                eChatCurrentIndex = 203, eChatIsTyping, eChatInputData, eChatOutputData, eChatSysUpTime, eCbwAtddConflict, eCbwAtddMin, eCbwAtddMax,
                eSiteSysDescription = 211, eSiteSysName, eSiteSysContact, eSiteSysUpTime, eSiteHostIp, eSiteHostPort, eSiteNtpIp, eSiteNtpIpv6,
                eSiteNtpOffset, eSiteRealDt, eSiteAgingTime, eSiteEthPortOperState, eSiteEthPortAdminState, eSiteEthPortFailureAction, eSiteExtAlarmText, eSiteExtAlarmAdminState, eSiteExtAlarmStatus, eSiteExtAlarmCount,
                eRingSupport = 229, eRingLinkMode, eRingLinkModeConfig, eRingVlanIds, eRingMaxAllowedTime, eRingMinRequiredTime, eRingRPLState,
                eHUBBridgeMode = 236, eVLANSupported, eVLANEgressMode, eVLANIngressMode, eVLANPortDefVID, eVLANLAN1UntaggedVIDs, eVLANLAN2UntaggedVIDs, eVLANSFPUntaggedVIDs, eVLANLAN1FilteredVIDs, eVLANLAN2FilteredVIDs, eVLANSFPFilteredVIDs,
                ePortConnections = 247, 
                eSyncLossThreshold = 248, 
                eQoSMode = 249, eQoSVlan, eQoSDiffserv, eQoSMir, eQoSWeight, eQoSMaxRtWeight, eQoSVlanSet, eQoSDiffservSet,
                eTelnetOn = 257, eCpuId, eGSSTime, eGSSLatitude, eGSSLongitude, eGSSAltitude, eGSSNSIndicator, eGSSEWIndicator, eGSSNumOfSatellites, eGSSTxPhase,
                eDistanceStr = 267, eMpNumOfLinks, eBtsState, eSectorName, eSectorId, eMpLinksMonitorComp, eMpBtsMonitorComp, eMpLinksConfigComp, eMpCpeNameInBts, eMpCpeLocationInBts, eMpCpeNumOfTs, eMpCpesChangesCounter, eMpLinkPassword, eMpNumOfTimeSlots, eMpMembershipState,
                eMpCpeRemoteMonitorComp, eCpeState, eSiteLocation, eMpCpeRemoteConfComp, eMpCpeLinkState, eMpMirUpLink, eMpMirDownLink, eMpChannelAllowbilityStr,
                ePerfMonCurrent = 290, ePerfMonInterval, ePerfMonDay, ePerfMonTxThreshRemote, ePerfMonRxThresh1Remote, ePerfMonRxThresh2REmote, ePerfMonBBERThreshREmote, ePerfMonEthCapacityThreshKbpsRemote, ePerfMonHighTrafficThreshKbpsREmote, ePerfMonThresh, ePerfMonRxThresh1, ePerfMonRxThresh2, ePerfMonBBERThresh,
                ePerfMonEthCapacityThreshKbps, ePerfMonHighTrafficThreshKbps,
                eAntennaConnectType = 305, eIduGbeSupported = 306, 
                TxOperationMode = 307, 
                eVlanTableTag = 308, eVlanTabelPriority, eVlanTblMajorMode, eVlanTblEgressMode, eVlanTblIngressMode, eVlanTblEgressFilter1, eVlanTblEgressFilter2, eVlanTblEgressFilter3, eVlanTblEgressFilter4,
                eActiveAlarmTimeT = 317, eActiveAlarmText, eActiveAlarmIfIndex, eActiveAlarmSeverity, eActiveAlarmCounter,
                eSectorSupportedCbws = 322,
                eFalseRadarConfiguration = 323, eFalseRadarLastDetectedTime, eFalseRadarLastDetectedRadarType, eFalseRadarLastDetectedFrequency, WiSupport,
                eActiveAlarmRoot = 328, 
                eTdmLineInterface = 329,
                FloodOverload = 330,
                OduVlanSuppodted = 331, OduVlanIngessMode, OduVlanEgressMode, OduVlanEgressTag, OduVlanEgressProvTag, OduVlanFilters,
                IduVlanMode = 337, IduVlanMembershipVids, IduMembershipPortsCode, IduVlanMemberUntagHandle, IduVlanMemberTag, QosCpeUpMir, QosCpeDownMir, QosCpeUpWeight, QosCpeDownWeight, QosCpeAdminState, VlanDisable, OduVlanSuppodtedMonitor, 
                /// <summary>
                /// From here to the end every value is implicit. Inserting a member anywhere but at
                /// the end shifts all the values after it.
                /// </summary>
                eNumOfSpectrumChannels = 349, eSpectrumChannelComp, eSpectrumTimestamp, eRxPowerAntennaB, eRxPowerAntennaA, eMinMaxSpectrumFreq, eOduGbeSupportedInit, PreferedChannels, OduCableCrcErrors, PortsCrcErrors, SuAcPortsCrcErrors, IduCableCrcErrors, spectrumTimeout2k, eTdmLineImpedance, GeoLocation, CpeGeoLocationInHbs, BtsAzimuth, BtsCenteralAngle, MobilitySupport, MobilityTypeInBts, MobilityLevelInBts, MobilTypeInCpe, MobilLevelInCpe, CpeRateIndex, MpMembershipState2nd, MaxNumOfHSUs, eUntagFilteredBitmap, PoeSupported, PoeTemperature, PoeConsumption, PoeVoltage, EthPortOperState, EthPortAdminState,
                MobilityMaxDistance, MobilityRssThreshold, ComboBandCbw5AdminState, ComboBandCbw10AdminState, ComboBandCbw20AdminState, ComboBandCbw40AdminState, ComboBandCbw80AdminState, ComboBandDefaultChannels, ComboBandAvailableCbw, ComboBandDefaultCbw, ComboBandMinFreq, ComboBandMaxFreq, ComboBandResolution, ComboBandDfsOn,
                eHssInterSynchMode, eHssInterSynchAvailability,
                MacAddrInBts, VlanProviderTpid, VlanProviderTpidList, eHssExtPulseStateEth, eHssSupportedProto, eHssSynchStatusEth, eHssDomainId, eHssDesiredsynchProto, eHssVlanConfig, HssAssociatedNumber, HssAssociatedDescription, HssDiscoveryAction, HssEthPreDiscovery, HssEthDiscoveryData,
                eODUAggregateCapacity, eMpNumOfTimeSlotsUL, eMpCpeNumOfTsUL, eMpBtsUtilMonitorComp, eMpLinksUtilMonitorComp,
                ConnectionType, eHssEhsmIpAddress, eHssEhsmIpv6Address, eHssDelayToEhsm,
                eSyncAcqusitionSeconds,
                eProxyRegistration,
                GeneralCookie,
                eSubProjectType,
                eDeviceTypeState,
                eDelaySensitivity,
                eSiteHostModel,
                eSiteHostUser,
                eSiteHostPassword,
                eSiteHostIpv6,
                eSnmpModel,
                eIduVLANEgressModeForEHss,
                eIduVLANIngressModeForEHss,
                OduVlanEgressModeForEHss,
                eVLANSupportedForEHss,
                eAes256Supported, 
                eAes256Enabled,
                eAes256Status,
                eUcbpSharingPercentage,
                eUcbpMinCSLength,
                GpsState,
                GpsLatitude,
                GpsLongitude,
                GpsAltitude,
                WiFiPowerMode,
                ShutdownTimerUserConfig,
                BatteryShutdownTimeLeft,
                Temperature,
                GpsTime,
                GpsNumSatellites,
                HssRfpPhase,
                QoSUpTtlMs,
                QoSDownTtlMs,
                QoSUpStrict,
                QoSDownStrict,
                SnmpUserName,
                SnmpPassword,
                SnmpProfile,
                SnmpLastAccessTime,
                AlignmentManualAngle,
                AlignmentStatusPolling,
                AlignmentStatus,
                Alignment3X3Step,
                Alignment3X3TotalSteps,
                AlignmentLastReportManualAngle,
                AlignmentLastReportUpTput,
                AlignmentLastReportDownTput,
                AlignmentLastReportRss,
                AlignmentLastReportMcsIndexUp,
                AlignmentLastReportMcsIndexDown,
                RxChains,
                OduPowerConsumption,
                AntennaTemprature,
                AlignmentLastReportElectroAnglesHsu,
                eOduGbeSupported,
                eInitSysUpTime
            };

            /// <summary>
            /// <B>Types Of TDM Line Codings</B> 
            /// </summary>
            public enum eTDMLineCodings : int
            {
              /// <summary>
              /// Binary 8 Zero Substitution 
              /// </summary>
                eTDMLineCodingB8ZS  = 2,
              /// <summary>
              /// Alternate Mark Inversion 
              /// </summary>
                eTDMLineCodingAMI   = 5
            }

            /// <summary>
            /// <B>Port Connection Types</B> 
            /// </summary>
            [FlagsAttribute]
            public enum ePortConnectionType
            {
                /// <summary>
                /// LAN1 - LAN2
                /// </summary>
                Lan1Lan2 = 1,
                /// <summary>
                /// LAN1 - SFP 
                /// </summary>
                Lan1Sfp = 2,
                /// <summary>
                /// LAN2 - SFP  
                /// </summary>
                Lan2Sfp = 4
            };

            #endregion
	
			#region Safety
		/// <summary>
		/// security safety mode values
		/// </summary>
		public enum SecurityMode : int
		{
			/// <summary>
			/// undefined/unknown security mode
			/// </summary>
			Undefined = 0,

			/// <summary>
			/// standard, unolocked security mode
			/// </summary>
			Standard = 1,
			/// <summary>
			/// high security mode
			/// </summary>
			High = 2,
			/// <summary>
			/// very high security mode
			/// </summary>
			VeryHigh = 3
		}

		public enum Aes256Statuses : int
		{
			NotOperating = 1,
			PartlyOperating = 2,
			Operating=3
		}
		#endregion

			#region Quality
		/// <summary>
		/// The values are implicit and count up from 0, so inserting a member shifts every status
		/// after it.
		/// </summary>
		public enum UploadMobilitySettingsStatus: int
		{
			ReadyForUpload = 0,
			NotReadyForUploadHbsInActive,
			NotReadyForUploadMoreThanMaxNumOfHsus,
			NotReadyForUploadNotEnoughTS,
			InvalidDeviceUploadErrorNotHbs,
			InvalidDeviceInvalidRwCommunity,
			InvalidDeviceNotLink32Supported,
			InvalidDeviceMobilitySettingNotCompatiable,
			WarningMobilitySettingNotCompatiable,    
			InvalidDeviceConnectivityProblem,
			InvalidDeviceBadFormat,
			InvalidDeviceHBSNotMobilitySupported,     
			InProgress,
			UploadFailedConnectivityProblem,
			UploadFailedGeneralError,
			Done
		}
		#endregion
			#region synchsrv enums
		/// <summary>
		/// Types of syncsrv states
		/// </summary>
		public enum SyncSrvStates : int
		{
			/// <summary>
			/// syncsrv is un-configured
			/// </summary>
			None = 0x00,					
			/// <summary>
			/// syncsrv is configured and set to MandatoryDisabled
			/// </summary>
			MandatoryDisabled = 0x01,		
			/// <summary>
			/// syncsrv is configured and set to Disabled
			/// </summary>
			Disabled = 0x02,					
			/// <summary>
			/// syncsrv is configured and set to Enabled
			/// </summary>
			Enabled = 0x03
		}

		/// <summary>
		/// Types of syncsrv performance states of sync-e
		/// </summary>
		public enum SyncSrvSyncEPerfStates : int
		{
			/// <summary>
			/// out-performance values of sync-e
			/// </summary>
			None = 0x00,						
			/// <summary>
			/// out of performance (>12.5 ppm)
			/// </summary>
			High = 0x01,						
			/// <summary>
			/// out of performance (<12.5 ppm)
			/// </summary>
			Low = 0x02,							
			/// <summary>
			/// sync-e is in holdover
			/// </summary>
			Holdover = 0x03,					
			/// <summary>
			/// sync-e failed
			/// </summary>
			Failure = 0x04,						
			/// <summary>
			/// sync-e N/A
			/// </summary>
			NotApplicable = 0x05,				
			/// <summary>
			/// sync-e set to ref clk
			/// </summary>
			RefClk = 0x06,	
			/// <summary>
			/// sync-e not supported
			/// </summary>
			NotSupported = 0x07					
		}

		/// <summary>
		/// Types of out-of-perfromance values for 1588-tc
		/// </summary>
		public enum SyncSrv1588TcPerfStates : int
		{
			/// <summary>
			/// out-performance wvalues of 1588
			/// </summary>
			None = 0x00,						
			/// <summary>
			/// out performance value of 2.5ppb
			/// </summary>
			High = 0x01,						
			/// <summary>
			/// out performance value of 2.5ppb
			/// </summary>
			Low = 0x02,	
			/// <summary>
			/// 1588 N/A
			/// </summary>
			NotApplicable = 0x03,
			/// <summary>
			/// 1588 not supported
			/// </summary>
			NotSupported = 0x04
		}
		
		/// <summary>
		/// Types of WiFi status
		/// </summary>
		public enum WiFiApStatuses : int
		{
			/// <summary>
			/// WiFi is turned off
			/// </summary>
			Off = 0x01,
			/// <summary>
			/// WiFi is turned on, no active connections
			/// </summary>
			On = 0x02,
			/// <summary>
			/// WiFi is connected, but no internet access
			/// </summary>
			Connected = 0x03,
			/// <summary>
			/// has limited internet access
			/// </summary>
			Limited = 0x04
		}

		/// <summary>
		/// supported WiFi secirity enctyption types
		/// </summary>
		public enum WiFiSecurityTypes : int
		{
			/// <summary>
			/// no encoding
			/// </summary>
			Open = 0x01,
			/// <summary>
			/// WEP
			/// </summary>
			Wep = 0x02,
			/// <summary>
			/// WPA-2
			/// </summary>
			Wpa2 = 0x03
		}
		#endregion
		
		#region Ethernet time source
		/// <summary>
        /// IGMP modes 
        /// </summary>
        public enum IGMPSnoopingMode : int
        {
            none = -1,
            unknown = 0x00,
            MandatoryDisabled = 0x01,
            Disabled = 0x02,
            Enabled = 0x03
        }

        public enum Authenticator8021X : int
        {
            Undefined = 0x00,
            MandatoryDisabled = 0x01,
            Disabled = 0x02,
            Enabled = 0x03
        }
		#endregion

        #region  Radius Authentication

        /// <summary>
        /// validation process results
        /// </summary>
        public enum RadiusUserAccessValidationResults : int
        {
            RadiusUserAccessValidationNone = 0x00,
            RadiusUserAccessValidationSuccess = 0x01,
            RadiusUserAccessValidationTimeout = 0x02
        }
        #endregion

		#region DHCP Relay Agent
		/// <summary>
		/// Types of DHCP/PPPoE filters 
		/// </summary>
		public enum DhcpPpoeFiltering : int
        {
			Select = -1,
			NoFiltering = 0x00,
			PPPoE = 0x01,
			Server = 0x02,
			Client = 0x03,
			ServerAndClient = 0x04
        }

		/// <summary>
		/// Types of circuit ID sources
		/// </summary>
		public enum CircuitIdSource : int
        {
			Undefined = 0x00,
			HbsMacAddress = 0x01,
			HbsName = 0x02,
			HbsSerialNumber = 0x03
        }

		/// <summary>
		/// Types of remote ID soureces
		/// </summary>
		public enum RemoteIdSource : int
        {
			Undefined = 0x00,
			HsuMacAddress = 0x01,
			HsuName = 0x02,
			HsuSerialNumber = 0x03
        }

		/// <summary>
		/// Types of NAS identifier convention
		/// </summary>
		public enum NasIdentifierConvention : int
        {
			Undefined = 0x00,
			DeviceName = 0x01,
			DeviceLocation = 0x02,
        }
		
		/// <summary>
		/// Types of PPPoE filter types
		/// </summary>
		public enum PpoeFiltering : int
        {
			None = 0x00,
			Disable = 0x01,
			Enable = 0x02,
		}
		#endregion

        public enum HsuDelaySensitivities : int 
        {
            none = -1,
            Unknown = 0,
            Sensitive = 1,     
            /// <summary>
            /// The Gen4 registration commands always send this value, which is 2, as the delay
            /// sensitivity.
            /// </summary>
            Insensitive = 2
        }

        public enum HsuResourceTypes : int
        {
            none = -1,
            Unknown = 0,
            /// <summary>
            /// Written into the command strings as its integer value, for example AA as 1 and BE as
            /// 2. A value of none would be written as -1.
            /// </summary>
            AA = 1,
            BE = 2,
            undefined = 3
        }

        public enum MobilityLevels : int
        {
            /// <summary>
            /// Written as its integer value in the mobile registration commands.
            /// </summary>
            Unknown = 0,
            A = 1,
            B = 2,
            C = 3,
            D = 4
        }

        public enum MobilityTypes : int
        {
            /// <summary>
            /// Written as its integer value in the mobile registration commands, right before
            /// MobilityLevel.
            /// </summary>
            Unknown = 0,
            Fixed = 1,
            Nomadic = 2,
            Mobile = 3,
            Transportation = 4,
            ObsolteSegev = 5,
            Residential = 6,
            UlcEnterprice = 7,
            UlcResidential = 8
        }

        public enum eCapacityDirection : int
        {
            eUndefined = 1,
            eLow = 2,
            eHigh = 3
        }

        public enum eConfigPages:int
        {
            SystemPage = 0,
            SystemConfigPage = 1,
            ManagementPage = 2,
            ManagementPageVlanInfo = 3,
            ManagementData = 4,
            ChannelPage = 5,
            AntennaPage = 6,
            InventoryPage = 7,
            DateAndTimePage = 8,
            EthernetPage = 9,
            HssPage = 10,
            AdvancedPageFalseRadar = 11,
            EthernetPageAsymmetricConfig = 12,
            EthernetPageQos = 13,
            GlobalData = 14,
            MobilityPage = 15,
            CpeVlanConfiguration = 16,
            CpeQoServConfiguration = 17,
            SecurityPage = 18,
            RaduisServiceAututication = 19,
            GpsSyncPageHssInfo = 20,
            GpsSyncPage = 21,
            WiFiPage = 22,
            SyncServicePage = 23,
            ChannelPageWiMax = 24,
            ChannelPageAtpc = 25,
            RadiusPage = 26,
            IGMPPage = 27,
            CpeAutomaticRealignmentConfig = 28
        }

        public enum eCpeStates : int
        {
            linkOff = 1,
            violated = 2,
            unregistered = 3,
            registered = 4,
            authenticationError = 5,
            swUpgradeRequired = 6,
            registeredPassive = 7,
            registeredAlp = 8
        }
	}
}
