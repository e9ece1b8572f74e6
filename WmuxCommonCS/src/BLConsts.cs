/*
 * Holds the shared constants, data carriers and enumerations of the management layer, all nested
 * in one sealed class so callers name them as BLConsts.X. The only logic is
 * CpeOperationCmd.ToString, which turns an operation and its parameters into a comma-separated
 * command string led by a numeric operation code. It reads several of the enumerations and the
 * class's own constants while doing so. Most enumerations end with extra names; a name set to
 * another member shares that member's value, so one number from a device matches every name that
 * carries it.
 */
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
    /// Holds only constants and nested types, so there is no instance state to share. The class is
    /// sealed but not static, so `new BLConsts()` still compiles and yields an empty object. Nested
    /// types are reached through the class name; CpeOperationCmd itself spells
    /// BLConsts.MobilityTypes even from inside.
    /// </summary>
    public sealed class BLConsts
    {
        #region MIBs defaults
            /// <summary>Milliseconds in a second (016 monitor intervals).</summary>
            public const int MILLISECONDS_IN_SECOND = 1000;
            /// <summary>
            /// Bounds of the history events index, from HISTORY_EVENTS_MIN_INDEX = 1 up to
            /// HISTORY_EVENTS_MAX_INDEX = 256. The lowest index is 1, not 0.
            /// </summary>
            public const int HISTORY_EVENTS_MIN_INDEX = 1;
            public const int HISTORY_EVENTS_MAX_INDEX = 256;
            
            /// <summary>
            /// Caps on how many attributes one group may hold, one constant per group.
            /// MAX_NUM_OF_ATTRIBUTES_DEFAULT is 45 and is larger than every group-specific cap
            /// below it. The largest of those is 30, shared by REG_CPE_CONF, SRV_CATEGORY and
            /// BRIDGE_TABLE.
            /// </summary>
            public const int MAX_NUM_OF_ATTRIBUTES_DEFAULT = 45;
            /// <summary>
            /// Besides capping the history events group at 10, this value is the leading operation
            /// code that CpeOperationCmd.ToString writes for both site-walk throughput commands.
            /// Changing it therefore also changes those command strings, e.g. "10,2" for the stop
            /// command.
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
            /// <summary>
            /// With 6 record fields plus at most 8 more, a record needs 14 attributes, which leaves
            /// one spare under the cap of 15.
            /// </summary>
            public const int MAX_NUM_OF_ATTRIBUTES_ASSOCIATED_HSC = 15; //associated hsc record has 6 fields + max k is 8 (could be reduced if needed)
            public const int MAX_NUM_OF_ATTRIBUTES_BRIDGE_TABLE = 30;
			
            /// <summary>
            /// Two minutes. Multiplied by MILLISECONDS_IN_SECOND this gives 120 × 1000 = 120000 ms.
            /// </summary>
            public const int MAX_SECONDS_TO_RESTORE_FORGOTTEN_PASSWORD = 120;
            public const int TYPE_INTEGER = 1;
            /// <summary>
            /// LINE_DELIMETER separates items within one line of text. OID_DELIMETER joins the
            /// numeric arcs of an SNMP object identifier: base "1.3" plus "." plus
            /// DEFAULT_MIB_INDEX gives "1.3.0".
            /// </summary>
            public const string LINE_DELIMETER = "|";
            public const string OID_DELIMETER = ".";
            /// <summary>
            /// BTS_SESSION_ID and LOCAL_SESSION_ID are both "0", while REMOTE_SESSION_ID is "1". A
            /// comparison against "0" therefore cannot tell the BTS session from the local one.
            /// </summary>
            public const string BTS_SESSION_ID = "0";
            /// <summary>
            /// "0" is the instance suffix SNMP uses for a scalar object, the same index that
            /// eMPInterruptAtts.noAttribute and DataClass.New carry as numbers. DEFAULT_MIB_TTABLE
            /// is "1", the first row index of a table.
            /// </summary>
            public const string DEFAULT_MIB_INDEX = "0";
            public const string DEFAULT_MIB_TTABLE = "1";
            
            public const int MAX_RADAR_ON_VALUE = 31;
            public const string LOCAL_SESSION_ID = "0";
            public const string REMOTE_SESSION_ID = "1";
            /// <summary>
            /// Throughput ceilings in megabits per second, kept as doubles so that ratios against
            /// them do not truncate. For example 225 Mbps against the 450 ceiling gives 0.5, and 50
            /// against the 100 ceiling gives 0.5.
            /// </summary>
            public const double MAX_ETH_THROUGHPUT_VALUE_MBPS = 450.0;  //ATR project GbE link
            public const double MAX_ETH_THROUGHPUT_NOT_GBE_VALUE_MBPS = 100.0; //Gen18 project
            /// <summary>
            /// Both divisors are doubles, so conversions keep their fractions: 250000 bits /
            /// BITS_NUM_IN_MBITS = 0.25 Mbit, and 2500 kbit / KILOBITS_NUM_IN_MBITS = 2.5 Mbit.
            /// </summary>
            public const double BITS_NUM_IN_MBITS = 1000000.0;
            public const double KILOBITS_NUM_IN_MBITS = 1000.0;
            /// <summary>
            /// Lower bound of a remaining rate, 0.0. It is a double like the throughput ceilings it
            /// is compared alongside.
            /// </summary>
            public const double MIN_FIXED_REAMINING_RATE_VALUE = 0.0;
            /// <summary>
            /// Numerically the same as eBTSOperationModeValues: Deactivated is 1 and Activated is
            /// 2. An int read against these two constants lines up with that enum.
            /// </summary>
            public const int INACTIVE_MODE = 1;
            public const int ACTIVE_MODE = 2;
            /// <summary>
            /// Has the same value, 1000, as MILLISECONDS_IN_SECOND.
            /// </summary>
            public const int WAIT_BETWEEN_REGISTRATIONS = 1000;
			/// <summary>
			/// A key name and the two text values that go with it, "Yes" and "No". Being strings,
			/// they only equal a stored value of exactly the same text.
			/// </summary>
			public const string REG_UPDATES_KEY_NAME = "CheckUpdates";
            public const string UPDATES_ENABLED = "Yes";
            public const string UPDATES_DISABLED = "No";

            /// <summary>
            /// Magnitudes for coordinates in degrees. LAT_RANGE is 89, one short of the pole, while
            /// LONG_RANGE is 180 and ANGLE_RANGE covers a full turn of 360.
            /// </summary>
            public const int LAT_RANGE = 89;
            public const int LONG_RANGE = 180;
            public const int ANGLE_RANGE = 360;

            /// <summary>
            /// Default map centre in decimal degrees. Both values lie well inside ±LAT_RANGE and
            /// ±LONG_RANGE.
            /// </summary>
            public const Double DEFAULT_CENTER_LATITUDE = 51.47885;
            public const Double DEFAULT_CENTER_LONGITUDE = 0.0106;

            /// <summary>
            /// Field-name keys for device inventory and identity values. Each is one word without
            /// spaces, unlike the display titles such as PRODUCT_NAME_TITLE and GPS_TITLE, which
            /// contain spaces or punctuation.
            /// </summary>
            public const string MANUFACTURER = "Manufacturer";
            public const string MODEL_NAME = "ModelName";
            public const string SERIAL_NUMBER = "SerialNumber";
            public const string HARDWARE_REVISION = "HardwareVersion";
            public const string SOFTWARE_REVISION = "SoftwareVersion";
            public const string MAC_ADDRESS = "MACAddress";
            public const string NAME = "Name";
            public const string PRODUCT_ID = "ProductID";
            public const string BULK_VERSION = "BulkVersion";
            /// <summary>
            /// Display titles, kept apart from the keys: "Product Name" contains a space and
            /// GPS_TITLE combines latitude and longitude in one label. The coordinates themselves
            /// are keyed separately as GPS_LAT and GPS_LONG.
            /// </summary>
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

            /// <summary>
            /// A display title, GW_CONNECTIVITY_TITLE, paired with the key GW_CONNECTIVITY_STATUS
            /// for the value shown under it.
            /// </summary>
            public const string GW_CONNECTIVITY_TITLE = "GW connectivity";
            public const string GW_CONNECTIVITY_STATUS = "Status";

            /// <summary>
            /// Field-name keys for the radio cell's state and identifiers. As with the keys above,
            /// they match only text spelled exactly the same.
            /// </summary>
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
                /// A value type carrying everything needed to reach one device over SNMP: address
                /// and community, SNMPv3 user, password and modes, plus identity details of the
                /// unit. Being a struct, it is copied on assignment, so changing a copy's fields
                /// leaves the original unchanged. default(IpCommunityPair) leaves every string
                /// null, whereas each constructor fills strings with empty text instead.
                /// </summary>
                public struct IpCommunityPair
                {
                    /// <summary>
                    /// Ip and Community are declared together in one statement. Every constructor
                    /// sets both from its first two arguments.
                    /// </summary>
                    public string 
                        Ip, 
                        Community;
					public string SnmpUserName;
					public string SnmpPassword;
                    /// <summary>
                    /// Modes are enum values from GlobalConsts. AuthMode and PrivacyMode go with
                    /// SnmpUserName and SnmpPassword for SNMPv3 access.
                    /// </summary>
                    public GlobalConsts.AuthenticationMode AuthMode;
                    public GlobalConsts.SnmpMode SnmpMode;
                    /// <summary>
                    /// The two short constructors set SerialNumber and FreqId to string.Empty
                    /// rather than null. Only the long constructor takes them from its arguments.
                    /// </summary>
                    public string SerialNumber,
                                  FreqId;
                    public GlobalConsts.eCPUId CpuId;
					public GlobalConsts.SnmpV3PrivacyMode PrivacyMode;
                    public string SectorId;
                    /// <summary>
                    /// ChannelBandwidth is 0 unless the long constructor is used.
                    /// </summary>
                    public int ChannelBandwidth;
					
					/// <summary>
					/// IpCommuintyPair C'tor
					/// </summary>
					public IpCommunityPair(string ip, string community, string snmpUserName, string snmpPassword, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode,GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.One)
					{
						// A struct constructor here assigns every field; each of the three
						// constructors sets all twelve. Any field added later must be assigned in
						// all three as well.
						Ip = ip;
						Community = community;
						SnmpUserName = snmpUserName;
						SnmpPassword = snmpPassword;
						AuthMode = authMode;
						SnmpMode = snmpMode;
                        // Identity fields not taken as arguments get neutral values: empty
                        // strings, eCPUId.eNone and bandwidth 0.
                        SerialNumber = string.Empty;
                        FreqId = string.Empty;
                        CpuId = GlobalConsts.eCPUId.eNone;
						PrivacyMode = privMode;
                        ChannelBandwidth = 0;
                        SectorId = string.Empty;
					}

                    /// <summary>
                    /// Community-only form. It clears every SNMPv3 field: user and password become
                    /// empty and both AuthMode and PrivacyMode become None.
                    /// </summary>
                    public IpCommunityPair(string ip, string community)
                    {
                        Ip = ip;
                        Community = community;
                        SnmpUserName = string.Empty;
                        SnmpPassword = string.Empty;
                        AuthMode = GlobalConsts.AuthenticationMode.None;
                        // Unlike the two longer constructors, whose snmpMode argument defaults to
                        // SnmpMode.One, this one leaves SnmpMode at Undefined.
                        SnmpMode = GlobalConsts.SnmpMode.Undefined;
                        SerialNumber = string.Empty;
                        FreqId = string.Empty;
                        CpuId = GlobalConsts.eCPUId.eNone;
                        PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.None;
                        ChannelBandwidth = 0;
                        SectorId = string.Empty;
                    }

                    /// <summary>
                    /// Full form, adding serial number, frequency id, CPU id, sector and channel
                    /// bandwidth. snmpMode stays last so that it can keep its default of
                    /// SnmpMode.One.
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
            /// Describes one operation on a subscriber unit or a spectrum scan. ToString turns it
            /// into the comma-separated command text. Each Operation value reads only some of the
            /// properties; the rest are ignored for that operation.
            /// </summary>
            public struct CpeOperationCmd
            {
                /// <summary>
                /// Defaults returned when the backing field holds 0. Both MIR defaults are 0 and
                /// the time-slot default is 1. The mobile registrations write the MIR constants
                /// directly instead of MirUL and MirDL.
                /// </summary>
                private const int DEFAULT_MIR_DOWNLINK = 0;
                private const int DEFAULT_MIR_UPLINK = 0;
                private const int DEFAULT_NUM_OF_TIME_SLOTS = 1;
                /// <summary>
                /// Backing fields for MirDL and MirUL. In a struct they start at 0, so an unset MIR
                /// reads through its default.
                /// </summary>
                private int _mirDownLink;
                private int _mirUpLink;

                public string SessionID { get; set; }
                public string MacAddress { get; set; }
                /// <summary>
                /// Text identifier of the unit. ToString treats null, empty and "-1" alike and
                /// falls back to identifying by MacAddress. Any other text, even a single space, is
                /// written as the CpeId.
                /// </summary>
                public string CpeId { get; set; }
                public GlobalConsts.CpeOperation Operation { get; set; }

                
                /// <summary>
                /// Its meaning depends on Operation. In both registration forms the value 2 makes
                /// ToString write CpeId after it; any other value writes 255 there.
                /// </summary>
                public int Parameter { get; set; }
                /// <summary>
                /// Written as a plain number by the evaluation and registration commands, after the
                /// MAC field in each.
                /// </summary>
                public int AntTxMode { get; set;}
                /// <summary>
                /// Getter swaps a stored 0 for DEFAULT_MIR_DOWNLINK. With that constant at 0,
                /// setting 0 reads back 0 and setting 512 reads back 512.
                /// </summary>
                public int MirDL 
                {
                    get
                    {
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
                /// <summary>
                /// Same rule as MirDL: a stored 0 reads as DEFAULT_MIR_UPLINK, which is 0. The
                /// registration string writes MirUL before MirDL.
                /// </summary>
                public int MirUL 
                {
                    get
                    {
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
                /// <summary>
                /// Reads as DEFAULT_NUM_OF_TIME_SLOTS (1) whenever the field is 0. A freshly
                /// created command therefore reports one slot, and setting 0 also reads back 1.
                /// Negative values pass through unchanged.
                /// </summary>
                public int NumOfTS 
                {
                    get
                    {
                        // Worked example: NumOfTS = 0 reads 1; NumOfTS = 4 reads 4.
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
                /// <summary>
                /// Uplink counterpart with the same default of 1 for 0. It is the last field of the
                /// non-Gen4 registration strings.
                /// </summary>
                public int NumOfTSUL 
                {
                    get
                    {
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
                /// Identification-type codes in the command string. 1 means the next field is a MAC
                /// address and 3 means it is a CpeId. DEFAULT_MAC_ADDRESS fills the MAC field of
                /// the mobile registrations, which carry no real MAC.
                /// </summary>
                private const int MAC_IDENTIFIKATION = 1;
                private const int CPE_ID_IDENTIFIKATION = 3;
                private const string DEFAULT_MAC_ADDRESS = "000000000000";

                /// <summary>
                /// Appended exactly as given. A comma inside either value reads as an extra field
                /// separator, and a null value adds an empty field.
                /// </summary>
                public string Name {get;set;}
                public string Location {get;set;}

                /// <summary>
                /// Time ends the spectrum, estimate-throughput and suspend commands. FromFreq,
                /// ToFreq and FreqStep bound the scans and the site-walk test.
                /// </summary>
                public int Time { get; set; }
                public int FromFreq { get; set; }
                public int ToFreq { get; set; }
                public int FreqStep { get; set; }
                /// <summary>
                /// The mobility enums are written as their integer values, e.g.
                /// MobilityTypes.Mobile as 3 and MobilityLevels.B as 2.
                /// </summary>
                public BLConsts.MobilityTypes MobilityType { get; set; }
                public BLConsts.MobilityLevels MobilityLevel { get; set; }
                /// <summary>
                /// Optional in the fixed registrations, where null omits the field entirely. The
                /// mobile registrations always write it, so null there leaves an empty field
                /// between two commas.
                /// </summary>
                public string GeoLocation { get; set; }
                /// <summary>
                /// Gen4 registrations put ResourcesDl where the others put NumOfTS and ResourcesUl
                /// where they put NumOfTSUL. UpdateResources writes both after the resource type.
                /// </summary>
                public int ResourcesDl { get; set; }
                public int ResourcesUl { get; set; }
                /// <summary>
                /// Written as its integer value, e.g. HsuResourceTypes.BE as 2. An unset field
                /// gives 0 (Unknown).
                /// </summary>
                public BLConsts.HsuResourceTypes HsuResourceType { get; set; }
                public BLConsts.HsuDelaySensitivities DelaySensitivity {get; set;}

                /// <summary>
                /// String representation of the struct
                /// </summary>
                /// <returns>String representation of the struct</returns>
                public override string ToString()
                {
                    // A new builder is filled by exactly one switch branch. An operation without a
                    // branch returns string.Empty before the builder is read.
                    System.Text.StringBuilder retVal = new System.Text.StringBuilder();
                    // Each branch starts with its own operation code. EstimateTput shares code 1
                    // with evaluation, site-walk uses 10, and the remote commands use 101 to 103.
                    switch (Operation)
                    {
                        // Start and stop build the same text, e.g. MacAddress "M", Parameter 1,
                        // AntTxMode 2 gives "1,1,M,1,2". Only Parameter can distinguish them in
                        // the string.
                        case GlobalConsts.CpeOperation.EvaluationStart:
                        case GlobalConsts.CpeOperation.EvaluationStop:
                            retVal.Append(1).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(Parameter).Append(",")
                                  .Append(AntTxMode.ToString());
                            break;
						// Same first four fields as evaluation. The fifth is Time instead of
						// AntTxMode, e.g. "1,1,M,1,30".
						case GlobalConsts.CpeOperation.EstimateTput:
                            retVal.Append(1).Append(",")
                                    .Append(MAC_IDENTIFIKATION).Append(",")
                                    .Append(MacAddress).Append(",")
                                    .Append(Parameter).Append(",")
                                    .Append(Time.ToString()); 
							break;

                        // Trace with MacAddress "M", AntTxMode 1, nothing else set, Name "N",
                        // Location "L", Parameter 1: the result is "2,1,M,1,0,0,1,N,L,1,255,1".
                        // The 0,0 comes from the MIRs and the two 1s from the time-slot defaults.
                        case GlobalConsts.CpeOperation.Registration:
                            retVal.Append(2).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(AntTxMode.ToString()).Append(",")
                                  .Append(MirUL.ToString()).Append(",")
                                  .Append(MirDL.ToString()).Append(",")
                                  .Append(NumOfTS.ToString()).Append(",")
                                  .Append(Name).Append(",")
                                  .Append(Location);

                            // The field is skipped when GeoLocation is null but kept, empty, when
                            // it is "". The same command therefore has 12 or 13 fields depending
                            // on this.
                            if (GeoLocation != null)
                            {
                                retVal.Append(",").Append(GeoLocation);
                            }
                                  
                            retVal.Append(",").Append(Parameter);
                            // With Parameter 2 and CpeId "7", the tail becomes ",2,7" followed by
                            // NumOfTSUL. Otherwise it is ",1,255" for Parameter 1.
                            if (Parameter == 2)
                            {
                                retVal.Append(",").Append(CpeId);
                            }
                            else
                            {
                                retVal.Append(",").Append(255);

                            }

                            // NumOfTSUL is always last, so the reader finds it from the end
                            // whether or not GeoLocation was written.
                            retVal.Append(",").Append(NumOfTSUL.ToString());

                            break;

                        // Same code 2 and field order as Registration, except that ResourcesDl
                        // takes NumOfTS's place and three fields follow Parameter and the
                        // identifier: ResourcesUl, the resource type and a constant 2.
                        case GlobalConsts.CpeOperation.RegistrationGen4:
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

                            // The closing field is always HsuDelaySensitivities.Insensitive,
                            // written as 2; the DelaySensitivity property does not enter this
                            // string. A finished Gen4 command ends like ",255,10,2,2" for
                            // ResourcesUl 10 and resource type BE.
                            retVal.Append(",").Append(ResourcesUl.ToString());
                            retVal.Append(",").Append((int)HsuResourceType);
                            retVal.Append(",").Append((int)HsuDelaySensitivities.Insensitive);

                            break;

                        // Chooses the identification by CpeId. With "-1", MacAddress "M" and
                        // Parameter 0 the result is "3,1,M,0"; with CpeId "5" it is "3,3,5,0".
                        case GlobalConsts.CpeOperation.UnRegister:
                            // unreg
                            retVal.Append(3);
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
                        // E.g. MacAddress "M", Parameter 1 gives "4,1,M,1".
                        case GlobalConsts.CpeOperation.LinkSuspend:
                            retVal.Append(4).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(Parameter);
                            break;
                        // Identifies the unit by CpeId and then gives its MAC, e.g. "5,3,7,M".
                        // Unlike unregister, CpeId is written even when empty.
                        case GlobalConsts.CpeOperation.CpeReplacement:
                            retVal.Append(5).Append(",")
                                  .Append(CPE_ID_IDENTIFIKATION).Append(",")
                                  .Append(CpeId).Append(",")
                                  .Append(MacAddress);
                            break;
                        // The spectrum tool (014) names the same scans LOCAL_SPECTRUM and SCAN_FREQ, and the single-unit one REMOTE_SPECTRUM.
                        case GlobalConsts.CpeOperation.LOCAL_SPECTRUM:
                        case GlobalConsts.CpeOperation.SCAN_FREQ:
                        case GlobalConsts.CpeOperation.SpectrumStart:
                            // Three operation names share one scan command, e.g. From 5000, To
                            // 5100, Time 30 gives "6,5000,5100,30". No unit is addressed.
                            retVal.Append(6).Append(",")
                                 .Append(FromFreq).Append(",")
                                 .Append(ToFreq).Append(",")
                                 .Append(Time);
                            break;
                        // Stop has no arguments: the whole string is "7".
                        case GlobalConsts.CpeOperation.SpectrumStop:
                            retVal.Append(7);
                            break;
                        // Same scan fields as code 6, but aimed at one unit by MAC, e.g.
                        // "8,1,M,5000,5100,30".
                        case GlobalConsts.CpeOperation.REMOTE_SPECTRUM:
                        case GlobalConsts.CpeOperation.SpectrumStartSingle:
                            retVal.Append(8).Append(",")
                                  .Append(MAC_IDENTIFIKATION).Append(",")
                                  .Append(MacAddress).Append(",")
                                  .Append(FromFreq).Append(",")
                                  .Append(ToFreq).Append(",")
                                  .Append(Time);
                            break;
                        // Writes DEFAULT_MAC_ADDRESS and the two 0 MIR constants instead of
                        // MacAddress, MirUL and MirDL. With AntTxMode 1, Name "N", Location "L",
                        // null GeoLocation, Mobile, level B and Parameter 0 the result is
                        // "9,1,000000000000,1,0,0,1,N,L,,3,2,0,255,1".
                        case GlobalConsts.CpeOperation.CpeRegistrationMobile:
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
                        // Mobile counterpart of the Gen4 registration: ResourcesDl and ResourcesUl
                        // replace the time slots, and the same resource type and constant 2 close
                        // it.
                        case GlobalConsts.CpeOperation.CpeRegistrationMobileGen4:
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

                        // Start of the site-walk test. Time 30, From 5000, To 5100 and Step 10
                        // give "10,1,30,5000,5100,10".
                        case GlobalConsts.CpeOperation.StartSiteWalkTputTest:
                            retVal.Append(MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS).Append(",")
                                .Append(1).Append(",")
                                .Append(Time).Append(",")
                                .Append(FromFreq).Append(",")
                                .Append(ToFreq).Append(",")
                                .Append(FreqStep);
                            break;
                        // Stop is the same leading code followed by 2: "10,2".
                        case GlobalConsts.CpeOperation.StopSiteWalkTputTest:
                            retVal.Append(MAX_NUM_OF_ATTRIBUTES_HISTORY_EVENTS).Append(",")
                                .Append(2);
                            break;
                        // E.g. "11,1,M".
                        case GlobalConsts.CpeOperation.AuthorizateNow:
                            retVal.Append(11).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(MacAddress);
                            break;
                        // Picks MAC or CpeId the same way as UnRegister, then adds Parameter and
                        // Time, e.g. "12,1,M,0,60".
                        case GlobalConsts.CpeOperation.UnRegisterAndSuspend:
                            retVal.Append(12);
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
                        // The remote evaluation form has no identification fields at all, e.g.
                        // "101,1,2" for Parameter 1 and AntTxMode 2. As with the local pair, start
                        // and stop produce identical text.
                        case GlobalConsts.CpeOperation.EvaluationStartRemote:
                        case GlobalConsts.CpeOperation.EvaluationStopRemote:
                            retVal.Append(101).Append(",");
                            retVal.Append(Parameter).Append(",")
                                .Append(AntTxMode.ToString());
                            break;
                        // E.g. Parameter 1 gives "102,1".
                        case GlobalConsts.CpeOperation.DfsAndAcsDisable:
                            retVal.Append(102).Append(",");
                            retVal.Append(Parameter);
                            break;
                        // Appended as text; the result is the same three characters that the
                        // number 103 would give.
                        case GlobalConsts.CpeOperation.HsuInstallationConfirmation:
                            retVal.Append("103");
                            break;
                        // The resource type comes before the two resource counts, e.g.
                        // "13,1,M,2,10,5" for BE with ResourcesDl 10 and ResourcesUl 5.
                        case GlobalConsts.CpeOperation.UpdateResources:
                            retVal.Append(13).Append(",")
                                .Append(MAC_IDENTIFIKATION).Append(",")
                                .Append(MacAddress).Append(",")
                                .Append((int)HsuResourceType).Append(",")
                                .Append(ResourcesDl.ToString()).Append(",")
                                .Append(ResourcesUl.ToString());
                            break;
                        // Any operation not listed above, including the value an unset Operation
                        // holds if it has no branch, yields an empty string, never null.
                        default:
                            return string.Empty;
                    }

                    return retVal.ToString();
                }
            }

            /// <summary>
            /// Serialized with the data-contract serializer. The private fields carry the member
            /// names "Title" and "Serial", so renaming the fields or properties keeps the
            /// serialized form, while changing a Name string changes it.
            /// </summary>
            [DataContractAttribute]
            public class SpectrumChartsStorage
            {
                [System.Runtime.Serialization.DataMemberAttribute(Name = "Title")]
                private string _title;

                [System.Runtime.Serialization.DataMemberAttribute(Name = "Serial")]
                private string _serial;

                /// <summary>
                /// Plain accessors over the serialized fields. The properties themselves carry no
                /// contract attribute.
                /// </summary>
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

            /// <summary>
            /// A plain holder for one device's connection details. IsValid is a flag set by whoever
            /// fills the object; nothing here computes it.
            /// </summary>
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
				/// The property has the same name as its type, which C# allows; inside this class,
				/// SnmpcAccessParams resolves to whichever fits the use.
				/// </summary>
				public SnmpcAccessParams SnmpcAccessParams { get; set; }
            }

			/// <summary>
			/// Keeps the v1/v2 communities and the SNMPv3 context, security names and passwords
			/// side by side. All are set independently, and a new object starts with every string
			/// null.
			/// </summary>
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

            /// <summary>
            /// Combo band entry. SwitchOperation defaults to 0, which no eComboSwitchOperations
            /// member names, since that enum starts at 1.
            /// </summary>
            public struct SComboInfo
            {
                public string Id;
                public string Description;
                public string InstallFreq;
                public bool AdminState;
                public eComboSwitchOperations SwitchOperation;
                public string FreqId;
            }

            /// <summary>
            /// One spectrum channel's readings. The fields line up by name with the eObjFields
            /// eSpec* members, with noise values kept per antenna A and B.
            /// </summary>
            public struct SSpectrumData
            {
                public int Index;
                public double SpecFrequency;
                public bool SpecIsScanned;
                /// <summary>
                /// The scan timestamp is a double, while the CAC and radar timestamps are strings.
                /// </summary>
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

            /// <summary>
            /// TDM clock settings. Each clock has available, actual and desired values, matching
            /// eObjFields eTdmTxClockActual through eTdmMasterClockDesired and
            /// eTXClockAvailableState.
            /// </summary>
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
				// Names of 017 (the service mode of a unit in a 2000-to-5000 conversion).
				NormalMode = Normal,
				/// <summary>
				/// RemoteMode shares 2 with FullCompatibilityRemoteUpgradeAvailable. From 2 to 9
				/// each even value is a remote-station case and the next odd value its local twin,
				/// so for those values (value &amp; 1) == 1 means local.
				/// </summary>
				RemoteMode = FullCompatibilityRemoteUpgradeAvailable,

			}


            /// <summary>
            /// Every member through eMonitorStatic is numbered 0 to 44 explicitly, so reordering
            /// lines changes no value. Some later names reference members declared further down,
            /// which C# accepts as long as no chain loops back on itself.
            /// </summary>
            public enum eMpScheduleActions : int
            {
                /// <summary>
                /// Explicit values 0 to 44 in order. The first four actions keep their e prefix,
                /// while later ones use other naming styles.
                /// </summary>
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
                eMonitorStatic = 44,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                // The upgrade engine's polls (008 services) are the ulcSwu* actions above under other names.
                BROADCAST_SETTING = 45, ChangeCount = 46, CheckForUpdates = 47, CheckUpdates = 48, CheckUpdatesNotFirst = 49, CheckWiFiPower = 50,
                /// <summary>
                /// DeletingFile takes 43 from ulcSwuDeletingFileCancelRestore, so the next explicit
                /// number jumps from 51 to 53 and no member has 52.
                /// </summary>
                CONFIGURATION_MONITOR = 51, DeletingFile = ulcSwuDeletingFileCancelRestore, eMpActionAcsDfsOff = 53, eMpActionAimingFixationTimeOut = 54,
                eMpActionAimingStabilizeTimeOut = 55, eMpActionAlignmentDataMonitoring = 56, eMpActionAlignmentMeasuringPollingDataMonitoring = 57,
                eMpActionMPStatusMonitoring = 58, eMpActionSincTimeout = 59, eSwuUpdateRadiusCredentials = 60, GET_COUNTERS = 61,
                HistEventCount = 62, HttpTransfer = ulcSwuHttpTransferring, LicenseKeyDiagnosticMonitor = 64, MmUtilizationMonitorToFile = 65,
                /// <summary>
                /// MONITOR equals mpMonitor, declared a line later as 75; Monitor (68) and
                /// MONITORING (69) are separate values. Enum.ToString on 75 may return any of the
                /// names sharing it.
                /// </summary>
                MmUtilizationTransportElement = 66, MONITOR = mpMonitor, Monitor = 68, MONITORING = 69, MONITORING_CONFIG = 70, mpAgentIdRediscovery = 71,
                mpCPEConfigAcquisitionData = 72, mpFreqParamsMonitor = 73, mpMIRAcquisitionData = 74, mpMonitor = 75,
                mpRequestForEnablebroadcast = 76, OnlineGetRespondError = 77, READ_PROJECT_TYPE = 78, ReadCpesChanges = 79, ReadLinksData = 80,
                /// <summary>
                /// RefreshBtsCpes is also 75. The Restore* names share values with ulcSwu* actions,
                /// e.g. RestoreTimeout equals ulcSwuRestoring (36).
                /// </summary>
                RefreshBtsCpes = mpMonitor, RefreshBtsStaticMonitor = 82, RestoreDeleteFileTimeout = ulcSwuDeletingFile, RestoreFileVadation = ulcSwuValidatingFile,
                RestoreFileVadationPreTranferring = ulcSwuStatus, RestoreTimeout = ulcSwuRestoring, RestoreTransfer = ulcSwuTransferring, RunMonitorQueryInterval = 88,
                SaveUtilizationParamToFile = 89, SnmpConnectMonitorTimer = 90, SurveyorWriteToFile = 91, TransRecMode = 92,
                /// <summary>
                /// Several names collapse onto ulcSwuStatus (34), among them ulcSwuCheckingFile and
                /// ulcSwuStatusSampling. A switch can list only one of a set of names sharing a
                /// value as a case label.
                /// </summary>
                ulcSwuCheckingFile = ulcSwuStatus, ulcSwuDeviceStateSampling = ulcSwuBackuping, ulcSwuFTPTimeout = ulcSwuHttpTransferring, ulcSwuStatusSampling = ulcSwuStatus,
                ulcSwuTransferCmdSent = ulcSwuTransferring, ulcSwuUploadingFile = ulcSwuBackuping, ulcSwuValidatingUpgrade = ulcSwuValidatingFileTwoStep, WriteToFile = 100
            }

            /// <summary>
            /// Switch kinds used by SComboInfo.SwitchOperation. The enum has no 0 member, so a
            /// default value is unnamed.
            /// </summary>
            public enum eComboSwitchOperations : int
            {
                eNormalSwitch = 1,
                eDfsSwitch = 2,
                eHighResolutionSwitch = 3,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                Acs = 4, ALWAYS_DFS = 5, Automatic = 6, AutomaticWithIP = 7, CANCEL = InactiveMode, Combo_HOPPING = 9, Dfs = 10, FixedChannel = 11,
                /// <summary>
                /// INSTALL takes 18 from SwitchAllowed and SWITCH takes 19 from SwitchNotAllowed,
                /// as CANCEL takes 13 from InactiveMode. These names therefore compare equal to
                /// their targets, not to values of their own.
                /// </summary>
                Full32 = 12, InactiveMode = 13, INSTALL = SwitchAllowed, MasterSlaveSwitching = 15, Reset = 16, SWITCH = SwitchNotAllowed, SwitchAllowed = 18,
                SwitchNotAllowed = 19, UI = 20
            }

            /// <summary>
            /// IDU hardware kinds, with None at -1 below all real types. Unknown is 17 and
            /// IDU_UNKWN is 8; neither equals None.
            /// </summary>
            public enum eIDUType : int
            {
                /// <summary>
                /// -1 keeps "no IDU" apart from eIduE, which is 0 and therefore also the default
                /// value of this enum.
                /// </summary>
                None = -1,
                eIduE = 0,
                eIduD = 1,
                eIduC = 2,
                eIduR = 3,
                eIduMC = 4,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                AccessIDU = 5, E1T1 = 6, eIDUTypeMC = 7, IDU_C = eIduC, IDU_D = eIduD, IDU_E = eIduE, IDU_MC = eIduMC, IDU_R = eIduR,
                /// <summary>
                /// IDU_C through IDU_R are aliases of the eIdu* members, e.g. IDU_C == eIduC == 2.
                /// Casting 2 to this type matches both names.
                /// </summary>
                IDU_UNKWN = 8, IDUFastE1 = 9, IDUPlusModemE1_1_0 = 10, IP100A = 11, IP100H = 12, IpTDMCombo = 13, MRMC2 = 14, NewSPMCNP = 15,
                RAD_IDUPac = 16, Unknown = 17
            }

            public enum eLineInterface : int
            {
                /// <summary>
                /// Values start at 1; the capitalized names share them, so Balanced == balanced ==
                /// 1.
                /// </summary>
                balanced    = 1,
                unbalanced  = 2,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                Balanced = balanced, Unbalanced = unbalanced
            }

            public enum eLineImpedance : int
            {
                /// <summary>
                /// Same pattern: Standart == standart == 1 and NonStandart110 == nonStandart == 2.
                /// </summary>
                standart    = 1,
                nonStandart = 2,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                NonStandart110 = nonStandart, Standart = standart
            }

            /// <summary>
            ///  <B> Types of operation states </B>
            /// 
            /// INACTIVE in ACTIVE requiremnt 
            /// </summary>
            public enum eBtsStates:int 
            {
                /// <summary>
                /// Real states begin at 2, and 10 to 12 have no original member. A cast such as
                /// (eBtsStates)10 gives the value 10 with no original name behind it, while failure
                /// sits at 13.
                /// </summary>
                bitFailed = 2,
                inactive = 3,
                spectrum = 4,
                scanning = 5,
                cac = 6,
                transceiving = 7,
                standby = 8,
                unreachable = 9,
                failure = 13,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                // The names 016 compares with the unit's status byte take its value: serving/searching, in/out of service and their
                // twins (BtsServiceUp/Standby, ServiceActive/MaintenanceActive) are transceiving/standby, (not) active inactive, failed BIT.
                ACTIVE_AUTO = 14, ACTIVE_MANUAL = 15, Alarm = 16, AlignmentWithoutSync = 17, AlignmentWithSync = 18, BEACON_ON_MAX = 19,
                BEACON_ON_MIN = 20, BEACON_ON_NORMAL = 21, Bringing_Up = 22, bsRevertToFDD = 23, BTS_SELF_TEST = 24, BTSOAM = 25,
                /// <summary>
                /// CpeSearching equals standby (8) and CpeServing equals transceiving (7), so one
                /// status byte compares true against every name in its group.
                /// </summary>
                BtsServiceUp = transceiving, BwitchInFlightState = 27, CommonActivation = 28, Connected = 29, CpeSearching = standby, CpeServing = transceiving,
                Deactivate = inactive, DISCONNECTED = 33, eBDown = 34, eBInactive = 35, enDSOper_DeviceConfigure = 36,
                enDSOper_DeviceConnectionLost = 37, enDSOper_DeviceInitializing = 38, enDSOper_DeviceLoading = 39, enDSOper_DeviceMaintenance = 40,
                enDSOper_DeviceOperational = transceiving, enDSOper_DeviceStarting = 42, enDSOper_DeviceSynchronizing = 43, enDSOper_Installation = 44,
                /// <summary>
                /// FAILED aliases bitFailed and Failed aliases FAILED, so both read 2 through the
                /// chain. INACTIVE, Inactive, Deactivate and NotActive are all 3.
                /// </summary>
                FAILED = bitFailed, Failed = FAILED, IN_REGISTRATION = 46, INACTIVE = inactive, Inactive = inactive, Initialization = 47, InService = transceiving,
                InternalError = 49, LICENSE_VIOLATION_BTS_ON_AIR = 50, LinkUp = 51, LOCKED = 52, Maintenance = bitFailed, MaintenanceActive = standby,
                ManualAcceptPending = 55, NegotiationComplete = 56, NegotiationNotReady = 57, NegotiationPending = 58, NegotiationReady = 59,
                /// <summary>
                /// OutOfService and MaintenanceActive join the standby value 8, and Maintenance
                /// equals bitFailed (2). A switch on this enum may carry only one label per value.
                /// </summary>
                NetworkEntry = 60, NOT_ACCESSIBLE = 61, NotActive = inactive, Off = 63, On = 64, Operational = 65, OutOfService = standby, Pending = 67,
                RadarFound = 68, RECOVERY = 69, SectorOobeSended = 70, ServiceActive = transceiving, StandAlone = 72, Standby = standby,
                STATE_ALIGNMENT = 73, STATE_BOOT_MASTER = 74, STATE_BOOT_SLAVE = 75, STATE_BOOT_STANDALONE = 76, STATE_DISABLED = 77,
                STATE_INSTALL = 78, STATE_NONCERTIFIED = 79, STATE_OPERATIONAL = transceiving, STATE_SERVICE = 81, STATE_SPECTRUM = 82, STATUS_NON = 83,
                STATUS_UPDATE = 84, stLocalFlash = 85, stNoCommunication = 86, SwitchFrequencyInProgress = 87, Transmitting = transceiving, TX_ON = 89,
                Unconfigured = 90, Unknown = 91, Up = 92, Upgrade = 93
            }

            /// <summary>
            /// Interrupt codes. They start at EmptyInterrupt 0, the default value of the enum, and
            /// run without gaps up to LocalConnectionMode at 100.
            /// </summary>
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
                /// <summary>
                /// Numbering moves from hex to decimal here but stays continuous: 0x09 is followed
                /// by 10.
                /// </summary>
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
                LocalConnectionMode = 100,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                ActiveAlarmTable = 101, AirFail = 102, AirResyncSet = 103, AllConfig = 104, AllPPDIndication = 105, ANT_BAND = 106,
                ANTENNA_ALIGNMENT_FINAL_DATA = 107, ANTENNA_ALIGNMENT_LAST_REPORT = 108, ANTENNA_TYPE = 109, AssociatedCPES = 110,
                /// <summary>
                /// AssociatedHscs points forward to HssAssosiatedCU (304), and
                /// AutoRealignmentConfigurationTable points back to AutomaticRealignment (84).
                /// Forward references compile as long as no chain loops back on itself.
                /// </summary>
                AssociatedHscs = HssAssosiatedCU, AUTO_DEVICE_RESET = 112, AutoRealignmentConfigurationTable = AutomaticRealignment, BAND_MISMATCH = 114, BandChanged = 115,
                BandDetails = 116, BandMismatchStateQuery = 117, BASIC_SET = 118, BCPE_NO_C_TSUP = 119, BinaryAttributesBuilder = 120,
                BL_GET_REGISTERED_MOBILITY_DEVICES_BUNDLE = BtsGetCurrStation, BL_HSSd_INT = 122, BL_MANAGEMENTd_INT = 123, BL_MP_CPE_TTL = 124,
                BL_MP_NUMBER_OF_RESOURCES = 125, BL_MP_UPDATE_PARAMETERS = 126, BL_SECURITYd_INT = 127, BL_UCSERVICEd_INT = 128,
                BLInterruptDeviceOptionsChanged = 129, BTS = 130, BTS_ANTENNA = 131, BTS_SYSTEM = 132, BtsActiv = 133,
                BtsCpeDesiredRateIndexSet = 134, BtsGetCurrStation = 135, BtsGetStationLevel = 136, ClCpeServices = 137, CommitConfigData = 138,
                /// <summary>
                /// CONNECTION_GET, HsuConnectionTable_Get and RESTRICTION_TABLE_INT all equal
                /// upMembershipConnections (485), declared near the end.
                /// </summary>
                ConfigureDevice = 139, CONNECTION_GET = upMembershipConnections, ConnectionConf = 141, CookieRequest = 142, CPE = 143,
                CPE_LOCATION_CHANGE_REQUEST = 144, CPE_OPERATION = 145, CpeGeographicalCoordinatesMessageInBts = CpeGeoLocationInBts, CpeGeoLocationInBts = 147,
                DataReset = 148, Default = 149, DEVICE_CYCLE_CHANNELS = 150, DeviceAntennaTypeSet = 151, DeviceGetActiveAlarms = iActiveAlarms,
                DeviceGetVlanConfig = VlanTable, DoSetAttributesGroupRequest = 154, DRV_SRVC_ExecuteCommand = 155, DRV_SRVC_ResultCommand = BtsGetStationLevel,
                eBtsPerfMonCurrentData = 157, eBtsPerfMonDayData = 158, eBtsPerfMonMinorData = 159, eComboBandData = 160,
                eComboBandsValidationData = 161, eComboFreqIdConversionData = 162, eConfigChanged = 163, eCookieUpdate = 164, eCurrentPmData = 165,
                eGetChangeCurrentBandsStatePrePostDsSpectrum = BandDetails, eGetChangeSpecificBands = BandDetails, eGetDeviceActivationKey = 168,
                eHistoryEventsData = 169, eHistoryEventsDataCounter = 170, eKeepAlive = 171, ELM_NO_INTERRUPT_NEEDED = 172,
                emmGetHscMonitorCount = HssAssosiatedCU, emmGetHscMonitorTable = HssAssosiatedCUDescriptionIndex, emmGetHssDiscoveryTable = HssDiscoverOduDescriptionIndex, emmGetHssDiscoveryTableCounter = HssDiscoverOdu,
                emmReSyncHssDiscover = 177, eModelUpdated = 178, eMP_AGENT_VERSION = 179, eMP_AGENT_VERSION_SIXTEEN = 180, eMP_EXTERNAL_RT = 181,
                eMP_FILE_MANAGMENT_VER = 182, eMP_FILE_MANAGMENT_VER_MASTER = 183, eMP_ID_DEVICE_NAME = 184, eMP_IDU_DEVICE_IDENTITY = 185,
                eMP_IDU_HW_INFO = 186, eMP_IDU_LICENSE_KEY = 187, eMP_IDU_PLM_VERSION = 188, eMP_IDU_PRODUCT_NAME = 189,
                eMP_IDU_REQ_LICENSE_KEY = 190, eMP_IDU_SIFT_VERSION = 191, eMP_MANAGMENT_COM = 192, eMP_ODU_DEVICE_IDENTITY = 193,
                eMP_ODU_DEVICE_INFO = 194, eMP_ODU_DEVICE_NAME = 195, eMP_ODU_HARDWARE_INFO = 196, eMP_PRODNAME_PRODUCT_TYPE = 197,
                eMP_PROG_REPORT_INFO = 198, eMP_QUEUE_RESERVED = 199, eMP_RBL_BOARD_HW_BASE_LINE = 200, eMP_RBL_BOARD_TELECOM = 201,
                eMP_RBL_SFP_MODULE = 202, eMP_RBL_SW_BASE_LINE = 203, eMP_SIFT_VERSION = 204, eMP_SW_PRODUCT_INFO = 205, eMP_UNIT_ID = 206,
                // The field tool's alignment reads (009 AntennaAlignmentElement and FtaProcessController, 022's alignment page)
                // under the names that the HSU-direct device (009 CCpeManagerDirect) answers.
                eMpAfMasterConf = 207, eMPBLInterruptAck = 208, eMPBLInterruptCpeModemAlignment = GET_ANTENNA_ALIGNMENT_POLLING_DATA, eMPBLInterruptCpeModemAlignmentFinal = GET_ANTENNA_ALIGNMENT_FINAL_REPORT,
                eMPBLInterruptCpeModemAlignmentMeasuringPolling = GET_ANTENNA_ALIGNMENT_ELECTRICAL_ANGLE, eMPBLInterruptEstThroughput = 212, eMPBLInterruptGetSpectrumData = 213,
                eMPBLInterruptSetGeneralDataRequest = 214, eMPBLInterruptSRTtl = 215, eMPBLSendReq = 216, eMPToOI_BLGetFrequencies = 217,
                eMPToOI_BLHsuCategories = 218, eMPToOI_BLHSUtable = 219, eMPToOI_BLRadiusConfigurationUpdate = 220, enMPBLActive_CustomApply = 221,
                enMPBLActive_HsuCategoriesInfo = HsuCategories, enMpblUiInteractionRequired = 223, ePerfMonDayData = 224, ePerfMonVlanData = 225,
                ePerformanceMonitorData = 226, eRadiusAuthenticationData = 227, eSetChangeBandInfo = 228, ETHERNET_MAC_ADDRESS = 229,
                EthernetHsc = HssAssosiatedCUDescriptionIndex, EthernetHscs = 231, EventModelConnectionTable = 232, EventsCounter = eHistoryEventsDataCounter, EventsHistory = eHistoryEventsData,
                EVT_SYS_MON_GET_AUTOREALIGNMENT = AutomaticRealignment, EVT_SYS_MON_SET_AUTOREALIGNMENT = 236, FaGetBandMismatch = 237,
                FaGetCpeGeoLocationInBts = CpeGeoLocationInBts, FaGetCpeQosConfiguration = upQoSCpe, FaGetGeoInformation = 240, FaGetVLANConfiguration = VlanTable,
                FaSetsnmpCmDataCmd = 242, FaSetsnmpInterfaceResetSectorData = 243, FaSetsnmpInterfaceResetSystemData = 244,
                FaUpdateSwDownloadStatus = eModelUpdated, FLASH_UPCONVERTER = 246, ForceDownload = 247, FTA_CBW_First_Config_Request = GET_ANTENNA_ALIGNMENT_INIT_DATA,
                GC_BGND_GENERAL = 249, GENERAL_SET = 250, GenInd = 251, GeographicalCoordinatesMessage = 252, GeoInformationData = 253,
                GET_ANTENNA_ALIGNMENT_ELECTRICAL_ANGLE = 254, GET_ANTENNA_ALIGNMENT_FINAL_REPORT = 255, GET_ANTENNA_ALIGNMENT_INIT_DATA = 256,
                GET_ANTENNA_ALIGNMENT_POLLING_DATA = 257, GET_BAND_MISSMATCH = 258, GET_BTS_BRIDGE_TABLE_CNT_REQ = BridgeTableEntriesCounter,
                GET_BTS_BRIDGE_TABLE_RECORD_REQ = BridgeTable, get_CaptureKeyFile = eGetDeviceActivationKey, GET_DEVICE_DATA = 261, GET_QOS_CONFIG_DATA = 262,
                get_RxTraffic = 263, get_SwitchPortParams = upQoSCpe, get_ToBts_Vlan = VlanTable, get_TxPowerLinear = 266, GET_UP_TIME = iGetSysUpTime,
                GET_VLAN_CONFIG_DATA = 268, GETALL = 269, GetAutoReAlignmentData = 270, GetBandMismatch = 271, GetChangesCounterValue = 272,
                GetConfigData = 273, GetDeviceVersion = 274, GetDiscoveryTableLength = 275, GetHssAcquisitionData = 276,
                /// <summary>
                /// GETPERFMONDATA_DAILY_III and _IV both equal ThresholdsPerfMonDayIndex (477), and
                /// _LE equals eBtsPerfMonDayData (158). Several request names therefore arrive as
                /// one value.
                /// </summary>
                GetLinkDetectionHBSData = 277, GetNumberOfResources = 278, GETPERFMONDATA_DAILY_I = ThresholdsPerfMonDayIndex1, GETPERFMONDATA_DAILY_III = ThresholdsPerfMonDayIndex,
                GETPERFMONDATA_DAILY_IV = ThresholdsPerfMonDayIndex, GETPERFMONDATA_DAILY_LE = eBtsPerfMonDayData, GETPERFMONDATA_II_THRSHLD = iGetPerfMonThreshold, GETPERFMONDATA_II_THRSHLD_LE = 284,
                GETPERFMONDATA_OVERALL_I = ThresholdsPerfMon15MinutesIntervalIndex1, GETPERFMONDATA_OVERALL_III = ThresholdsPerfMon15MinutesIntervalIndex, GETPERFMONDATA_OVERALL_LE = eBtsPerfMonMinorData, GETPERFMONDATA_OVERALL_V = ThresholdsPerfMon15MinutesIntervalIndex,
                GETPERFMONDATA_PC_I = ThresholdsPerfMonCurrentIndex1, GETPERFMONDATA_PC_III = ThresholdsPerfMonCurrentIndex, GETPERFMONDATA_PC_LE = eBtsPerfMonCurrentData, GETPERFMONDATA_PC_V = ThresholdsPerfMonCurrentIndex,
                GetQoSConfigData = 293, GetRadioParams = ConnectionConf, GetRadiusAuthenticationData = 295, GetRegistrationTimeOut = 296, GetRemoteData = 297,
                GetTableData = 298, GetUpdateFileData = 299, GetUpdatesSchedule = 300, GetVlanConfiguration = 301, GpsAntennaType_Set = 302,
                HSS_ACT_NAME = 303, HssAssosiatedCU = 304, HssAssosiatedCUDescriptionIndex = 305, HSSChange = 306, HssDiscoverOdu = 307,
                HssDiscoverOduDescriptionIndex = 308, HssDiscoveryData = 309, HssMonitor = 310, HssUpaIp = 311, HSU_CMD = 312,
                HsuCategoriesSet = 313, HsuConnectionTable_Get = upMembershipConnections, HsuDiscoveryStatus = HssDiscoverOduDescriptionIndex, HsuParams = 316, iActiveAlarms = 317,
                iAlignmentFinalData = ANTENNA_ALIGNMENT_FINAL_DATA, iAlignmentMeasuringStatus = ANTENNA_ALIGNMENT_LAST_REPORT, iGetGeneral = 320, iGetGeoInformation = 321, iGetGlobal = 322,
                iGetLicenes = 323, iGetNumberOfLicenses = 324, iGetPerfMonBack = 325, iGetPerfMonData = 326, iGetPerfMonRefresh = 327,
                iGetPerfMonThreshold = 328, iGetRadiusAthenticationAccessResponse = 329, iGetSysUpTime = 330, IGMPSet = 331, iInitPerfMon = 332,
                iMPBL_GetActiveAlarms = iActiveAlarms, INITIAL_HANDSHAKING = 334, InitWorkingQueue = onDataBts, iNoInterrupt = 336,
                INT_COMBO_BAND_VALIDATION = 337, INT_NONE = 338, INT_QOS_ETHERNET_TABLE_WRITE = 339, INT_RESET_DEVICE = 340,
                INT_SERVICE_REQUEST = 341, INT_UPDATE_OT_PASSWORD = 342, intCMD_SPECTRUM_CMD_ACTION = 343, InterfaceTable = 344,
                InterlacedSaveToRAM = 345, Interrupt7_SubmitMIB3Req = 346, Interrupt9_SubmitMIB1Req = 347, INTERRUPT_COMMUNITY_CONFIG_RD_IDX = 348,
                INTERRUPT_COMMUNITY_CONFIG_TRAP_IDX = 349, INTERRUPT_COMMUNITY_CONFIG_WR_IDX = 350, InTouchRequestAlignmentDataForLink = 351,
                InTouchRequestGetAirInterfaceData = GET_ANTENNA_ALIGNMENT_INIT_DATA, InTouchRequestGetFreqIdSubBand = 353, InTouchRequestPutAirInterfaceData = 354,
                INTRP_Execute_Reset = 355, INTRP_Get_BTS_Information = 356, INTRP_Get_GEO_Information = 357, intSET_OPERATION = 358,
                InvalidInterrupt = 359, iPerfMonPrioData = 360, iPerfMonTreshold = 361, iRadiusSessionKeepAlive = 362, iSpectrumViewData = 363,
                LevelStructure = 364, licensesList = iGetLicenes, LinkQualityDetection = 366, LOCAL_CONNECTION_MODE = 367, LOCATION_CHANGE_REQUEST = 368,
                MP_ALL_IND_REG_vieModelDataInterrupt = 369, MP_GET_MOBILITY = 370, MP_NO_IND_REG_vieModelDataInterrupt = 371,
                MP_RESET_REQUEST_interrupt = 372, MP_SET_ATTR = 373, MP_SINGLE_HSU_MODE_SET = 374, MP_WMUX_RECONFIGURATION_REQUEST_interrupt = 375,
                MPBL_CALL_FLOW_NOTHING = 376, MPBL_CALL_FLOW_USER_AUTHENTICATION_CONFIG_INIT = eRadiusAuthenticationData,
                MPBL_INTERRUPT_WMUX_CHANGE_BAND_GET_BACK_LINK_COUNTER = 378, MPBL_INTERRUPT_WMUX_COMBO_SWITCH_BAND = eComboBandData,
                MPBL_INTERRUPT_WMUX_SET_COMBO_SWITCH_BAND = 380, MPBL_SET_MP_ALIGN = 381, mpblAnyWriteAttrRequest = 382,
                MPBLIBandsValidation = 383, MsgConfigurationOperation = 384, NEW_CPES_IDS = 385, nmsiCMD_NMS_IM_HSU_UPDATE_CONFIGURATION = 386,
                /// <summary>
                /// NONE (389), None (390), INT_NONE (338), NullInterrup (391) and iNoInterrupt
                /// (336) are separate values. Only EmptyInterrupt equals 0, the default value of
                /// the enum.
                /// </summary>
                no_action = 387, NO_MB_INTERRUPT = 388, NONE = 389, None = 390, NullInterrup = 391, NUM_OF_LICENSES = iGetNumberOfLicenses,
                NumberOfDiscoveredOdus = HssDiscoverOdu, NumOfAssocHscs = 394, NumOfDiscoveredOdu = 395, onDataBts = 396, OP_HBS_FALSE_RADAR = 397,
                OperationCpe = 398, OtPassword = 399, PerfMonCurrent = 400, PerfMonCurrentIndex1 = 401, PerfMonCurrentIndex2 = 402,
                PerfMonDay = 403, PerfMonDayIndex1 = 404, PerfMonDayIndex2 = 405, PerfMonInterval = 406, PerfMonIntervalIndex1 = 407,
                /// <summary>
                /// QOS_QUEUES_DATA points forward to QosGetCurrData (415), and qosCPEGetData to
                /// upQoSCpe (486), as do get_SwitchPortParams and FaGetCpeQosConfiguration.
                /// </summary>
                PerfMonIntervalIndex2 = 408, PerfMonQueries = 409, PtP_Cnf = GetConfigData, QOS_CHANGE = 411, QOS_QUEUES_DATA = QosGetCurrData, qosCPEGetData = upQoSCpe,
                qosCPESetData = 414, QosGetCurrData = 415, QosMaxCirDlStatus = 416, QosStatusComplete = 417, RADIUS_CPE_OPERATION = 418,
                readAllLicenseKeys = iGetNumberOfLicenses, RECENT_EVENTS_COUNTER = eHistoryEventsDataCounter, RECENT_EVENTS_TABLE = eHistoryEventsData, RecentEventCounter = 422,
                RecentEventsTable = 423, RegionalSettingsRestore = 424, REQ_USER = 425, ResetPasswordToken = 426, ReSetupRequest = 427,
                RestoreAllValuesToDefaults = 428, RESTRICTION_TABLE_INT = upMembershipConnections, Resync = 430, Save = 431, sBtsAutoBite = 432, SERVICE_CMD = 433,
                SERVICE_CONTROL_CMD = 434, ServiceCommandExtended = 435, SET = 436, set_AirResync = 437, SET_ALL_NODE_CFG_DATA_REQ = 438,
                SET_ANTENNA_PARAMS = 439, SET_ASYM_CONFIGURATION = 440, set_CaptureKeyFile = 441, SET_DEVICE_GEO_LOCATION = 442,
                SET_MANAGEMENT_VLAN = 443, SET_REMOTE_DEVICE_GEO_LOCATION = 444, set_Reset = 445, set_ResetBts = 446, SET_SNMP_TRAP_PARAMS = 447,
                SetBtsParms = 448, SetCommunity = 449, SetDataMultiStepFinished = 450, SetEthernetData = 451, SetHSUData2 = 452, SetIPParams = 453,
                SETPERFMONDATA_THRSHLD = 454, SetRemoteDeviceRequest = 455, SetSiteSurveyMode = 456, SinglePacket = 457, SITE_CONFIG_PAGE = 458,
                SNMP = 459, SNMP_RESTART = 460, SNMP_TRAP_DESTINATION_IPADDRESS = 461, SPECTRUM_GET = iSpectrumViewData, START_CONFIGURATION_MONITOR = onDataBts,
                SWITCH_BAND_ODU600 = 464, SwuOperOtPwdGenericCallbackProcess = 465, SyncSmRegTimeout = 466, SyncThresholdsMo = 467, System = 468,
                TaskChangeBand = 469, ThresholdsPerfMon = eBtsPerfMonCurrentData, ThresholdsPerfMon15Minutes = eBtsPerfMonMinorData, ThresholdsPerfMon15MinutesIntervalIndex = 472,
                ThresholdsPerfMon15MinutesIntervalIndex1 = 473, ThresholdsPerfMonCurrentIndex = 474, ThresholdsPerfMonCurrentIndex1 = 475,
                ThresholdsPerfMonDay = eBtsPerfMonDayData, ThresholdsPerfMonDayIndex = 477, ThresholdsPerfMonDayIndex1 = 478, ThresholdsPerfMonRemote = 479,
                UI_REFRSH = 480, UPDATE_V3_SNMP_USER_PROFILES = 481, UpdateConfigInterrupt = 482, UpdatesTable = 483, UpdateTables = 484,
                upMembershipConnections = 485, upQoSCpe = 486, upServiceCategoriesAdvancedData = 487, upServiceCategoriesData = HsuCategories,
                VALID_COMMUNITY = 489, VlanBridgeTableFullSize = BridgeTableEntriesCounter, VlanBridgeTableItems = BridgeTable, VLANConf = VlanTable, VlanTable = 493,
                VtpPageTimer = 494, WifiConfigSet = 495, wm_OnMpPerformanceCurrentReadyLocal = ThresholdsPerfMonCurrentIndex, wm_OnMpPerformanceCurrentReadyLocalRf = ThresholdsPerfMonCurrentIndex1,
                wm_OnMpPerformanceCurrentReadyRemote = 498, wm_OnMpPerformanceDayReadyLocal = ThresholdsPerfMonDayIndex, wm_OnMpPerformanceDayReadyLocalRf = ThresholdsPerfMonDayIndex1,
                wm_OnMpPerformanceDayReadyRemote = 501, wm_OnMpPerformanceReadyLocal = ThresholdsPerfMon15MinutesIntervalIndex, wm_OnMpPerformanceReadyLocalRf = ThresholdsPerfMon15MinutesIntervalIndex1,
                wm_OnMpPerformanceReadyRemote = 504
            };

            /// <summary>
            /// Undefined is 0 and is the default value. Mobility and Regular continue the sequence
            /// at 3 and 4.
            /// </summary>
            public enum ResyncType
            {
                Undefined = 0,
                PartialResync = 1,
                FullResync = 2,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                Mobility = 3, Regular = 4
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
                /// <summary>
                /// The IDU counterpart of eODUProductType (7), numbered 8.
                /// </summary>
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
                /// <summary>
                /// Numbered 19 between eTrapDestination and eIDUServices. Like every member up to
                /// 202 its value is explicit, so moving the line changes nothing.
                /// </summary>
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
                /// <summary>
                /// Link counters and statistics, each with an explicit number from 30 onward.
                /// </summary>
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
                /// From here a group gives only its first number and the rest follow by one:
                /// eChatCurrentIndex is 203, so eCbwAtddMax is 210, just before eSiteSysDescription
                /// at 211.
                /// </summary>
                eChatCurrentIndex = 203, eChatIsTyping, eChatInputData, eChatOutputData, eChatSysUpTime, eCbwAtddConflict, eCbwAtddMin, eCbwAtddMax,
                /// <summary>
                /// eSiteSysDescription 211 through eSiteExtAlarmCount 228 is eighteen names, and
                /// eRingSupport resumes at 229. The anchors let each group's count be checked
                /// against the next one.
                /// </summary>
                eSiteSysDescription = 211, eSiteSysName, eSiteSysContact, eSiteSysUpTime, eSiteHostIp, eSiteHostPort, eSiteNtpIp, eSiteNtpIpv6,
                eSiteNtpOffset, eSiteRealDt, eSiteAgingTime, eSiteEthPortOperState, eSiteEthPortAdminState, eSiteEthPortFailureAction, eSiteExtAlarmText, eSiteExtAlarmAdminState, eSiteExtAlarmStatus, eSiteExtAlarmCount,
                eRingSupport = 229, eRingLinkMode, eRingLinkModeConfig, eRingVlanIds, eRingMaxAllowedTime, eRingMinRequiredTime, eRingRPLState,
                eHUBBridgeMode = 236, eVLANSupported, eVLANEgressMode, eVLANIngressMode, eVLANPortDefVID, eVLANLAN1UntaggedVIDs, eVLANLAN2UntaggedVIDs, eVLANSFPUntaggedVIDs, eVLANLAN1FilteredVIDs, eVLANLAN2FilteredVIDs, eVLANSFPFilteredVIDs,
                ePortConnections = 247, 
                eSyncLossThreshold = 248, 
                eQoSMode = 249, eQoSVlan, eQoSDiffserv, eQoSMir, eQoSWeight, eQoSMaxRtWeight, eQoSVlanSet, eQoSDiffservSet,
                eTelnetOn = 257, eCpuId, eGSSTime, eGSSLatitude, eGSSLongitude, eGSSAltitude, eGSSNSIndicator, eGSSEWIndicator, eGSSNumOfSatellites, eGSSTxPhase,
                /// <summary>
                /// eDistanceStr 267 to eMpChannelAllowbilityStr 289 spans this and the next line.
                /// ePerfMonCurrent at 290 confirms the count.
                /// </summary>
                eDistanceStr = 267, eMpNumOfLinks, eBtsState, eSectorName, eSectorId, eMpLinksMonitorComp, eMpBtsMonitorComp, eMpLinksConfigComp, eMpCpeNameInBts, eMpCpeLocationInBts, eMpCpeNumOfTs, eMpCpesChangesCounter, eMpLinkPassword, eMpNumOfTimeSlots, eMpMembershipState,
                eMpCpeRemoteMonitorComp, eCpeState, eSiteLocation, eMpCpeRemoteConfComp, eMpCpeLinkState, eMpMirUpLink, eMpMirDownLink, eMpChannelAllowbilityStr,
                /// <summary>
                /// ePerfMonCurrent 290 through ePerfMonHighTrafficThreshKbps 304 continues onto the
                /// next line. The anchor eAntennaConnectType at 305 follows it.
                /// </summary>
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
                /// Last explicit anchor: eNumOfSpectrumChannels is 349. From here every later value
                /// depends on position, so inserting a name shifts all names after it by one,
                /// including names that alias later members.
                /// </summary>
                eNumOfSpectrumChannels = 349, eSpectrumChannelComp, eSpectrumTimestamp, eRxPowerAntennaB, eRxPowerAntennaA, eMinMaxSpectrumFreq, eOduGbeSupportedInit, PreferedChannels, OduCableCrcErrors, PortsCrcErrors, SuAcPortsCrcErrors, IduCableCrcErrors, spectrumTimeout2k, eTdmLineImpedance, GeoLocation, CpeGeoLocationInHbs, BtsAzimuth, BtsCenteralAngle, MobilitySupport, MobilityTypeInBts, MobilityLevelInBts, MobilTypeInCpe, MobilLevelInCpe, CpeRateIndex, MpMembershipState2nd, MaxNumOfHSUs, eUntagFilteredBitmap, PoeSupported, PoeTemperature, PoeConsumption, PoeVoltage, EthPortOperState, EthPortAdminState,
                MobilityMaxDistance, MobilityRssThreshold, ComboBandCbw5AdminState, ComboBandCbw10AdminState, ComboBandCbw20AdminState, ComboBandCbw40AdminState, ComboBandCbw80AdminState, ComboBandDefaultChannels, ComboBandAvailableCbw, ComboBandDefaultCbw, ComboBandMinFreq, ComboBandMaxFreq, ComboBandResolution, ComboBandDfsOn,
                /// <summary>
                /// eHssInterSynchMode continues one past ComboBandDfsOn. None of the names from
                /// here onward carries its own number.
                /// </summary>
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
                eInitSysUpTime,
                // Used by callers, not declared before; values continue implicitly.
                account_chat_currentIndex, account_chat_isTyping, ACS_STATE, ACTIVE_PROTECTION_MODE, agingTime, Air, AIR_FREQUENCY,
                AIR_FREQUENCY_RESOLUTION, AIR_LINK_WORKING_MODE, AIR_MAX_FREQUENCY, AIR_MIN_FREQUENCY, AIR_SCANNING_OPER_STATE, airsin, androsin,
                ANTENNA_CONNECTION_TYPE, ANTENNA_GAIN, ANTENNA_GAIN_SUPPORTED, ANTENNA_GAIN_TX_MODE, ANTENNA_TYPE, Ara, ARA_TDM_SERVICE_VALUE,
                ARA_TDM_SRV_EVAL, ARLDRadio, associatedModemsTxPowerConfig, ATDD_UNIT_DESIRED_TYPE, ATTR_BAND_ID, ATTR_CPU_VER_MAJOR_VERSION,
                ATTR_CPU_VER_MINOR_VERSION, ATTR_IDU_DETECTION_MODE, ATTR_NUM_OF_SFP_PORTS, ATTR_ODU_AIR_FREQ_RESOLUTION, ATTR_ODU_AIR_MIN_FREQ,
                ATTR_ODU_CHANNELS_FREQ_OPER_STATE, ATTR_ODU_CHANNELS_NUMBER, ATTR_PRODUCT_ID, ATTR_SFP_PROPERTIES, ATTR_SNMP_COMMUNITY_READ,
                ATTR_TDM_LINE_CODING, ATTR_TDM_TYPE, AVAILABLE_CHANNEL_BANDWIDTH, basic_ara_ethActive, basic_ara_ethIpConnection,
                basic_ara_ethThoroughput, basic_ara_remoteTdmEvalQuality, basic_ara_remoteTdmQuality, basic_link_aairDuplexMode,
                basic_link_active_trunks, basic_link_available_trunks, basic_link_bad_frames, basic_link_cbw, basic_link_configured_trunks,
                basic_link_frequency, basic_link_idu_hw_revision, basic_link_idu_product_type, basic_link_idu_sw_revision, basic_link_link_status,
                basic_link_mounted_trunks, basic_link_name, basic_link_port_in_bytes, basic_link_port_in_frames, basic_link_port_out_bytes,
                basic_link_port_out_frames, basic_link_radio_modulation, basic_link_rfd, basic_link_rxPower, basic_link_serial_number,
                basic_link_srvMode, basic_link_ssid, basic_link_total_frames, basic_opo_link_lock_name, BUZZER_ADMINISTRATIVE_STATE,
                /// <summary>
                /// CHAT_MESSAGE borrows eFODUChatInputData's value. An implicit next name would
                /// then take eFODUChatInputData + 1, the value of eFODUChatOutputData, so
                /// conf_gen_system_frame_fill is pinned to CHANNELS_OPER_STATE + 2, as if
                /// CHAT_MESSAGE had used the slot between them.
                /// </summary>
                CHANNEL_BANDWIDTH_VALUE, CHANNELS_AVAILABE_STATE, CHANNELS_NUMBER, CHANNELS_OPER_STATE, CHAT_MESSAGE = eFODUChatInputData, conf_gen_system_frame_fill = CHANNELS_OPER_STATE + 2,
                conf_sys_sfpProperties, CPUID, DB_LINK_NAME, DESIRED_NUMBER_OF_TDM_TRUNKS, DESIRED_RATE_INDEX, DESIRED_TX_RATE, DFS_STATE,
                DISCOVERY_START_STOP, eAirChannelPlanInUse, eAirFrequencyPlanIndex, eAirLicensedCapacity, eApproveRelBWIntervals,
                eClient24GHZChatting, eDesyncThreshold, eFARAPOSServicesIndex, eFARAPOSServicesMaxRateIndex, eFARAPOSServicesMinRateIndex,
                eFARAPOSServicesReason, eFARAPOSServicesState, eFAvailableRate, eFCHANNELS_FreqAdminState, eFCHANNELS_FreqDefault,
                eFCOMBO_BAND_ADMIN_STATE, eFCOMBO_BAND_DESCRIPTION, eFCOMBO_BAND_HSS_ETHERNET_VLAN, eFCOMBO_BAND_ID, eFCOMBO_BAND_INSTALL_ALLOWED,
                eFCOMBO_BAND_INSTALL_FREQ, eFCOMBO_BANDS_NUMBER, eFCOMBO_FREQ_BAND_ID, eFCOMBO_SWITCH_BAND, eFCPU_ID, eFDfsType,
                eFHISTORY_EVENTS_COUNTER, eFHISTORYTABLEIFINDEX, eFHISTORYTABLESEVERITY, eFHISTORYTABLETEXT, eFHISTORYTABLETIME,
                eFHSS_DESIRED_SYNC_PROTO, eFHSS_SUPPORTED_SYNC_PROTO, eFHSSRFPTABLE, eFHUBMODE, eFIDU_Cable_Crc_Errors, eFIDU_DETECTION_MODE,
                eFIDU_OPO_SUPPORT, eFIDU_TDMLINECONFIGURATION, eFIDUGbESupported, eFIDUGbESupported_Bookmark, eFIDUTdmLineImpedanceConfiguration,
                eFIduVlanMemberPortsCode, eFIduVlanMemberTag, eFIduVlanMemberUntagHandeled, eFIduVlanMemberVIDs, eFIduVlanMode,
                eFInstallFreqAndCBW, eFInterfaceError, eFInterfaceError_crcErrors, eFInterfaceVlanConf, eFMaxTxPower, eFNumOfSFPPorts,
                eFOD_AggregatedCapacity, eFOD_HSS_ASSOSIATED_CU_DESCRIPTION, eFOD_HSS_ASSOSIATED_CU_NUM, eFOD_HSS_DISCOVER,
                eFOD_HSS_DISCOVER_DESCRIPTION, eFOD_HSS_DISCOVERED_ODUS_NUM, eFODU_BridgeConfig, eFODU_QOS_DiffServ, eFODU_QOS_DiffServ_Set,
                eFODU_QOS_Max_RT_Weight, eFODU_QOS_MIR, eFODU_QOS_Mode, eFODU_QOS_Vlan, eFODU_QOS_Vlan_Set, eFODU_QOS_Weight,
                eFODU_VLAN_EGRESS_MODE_BOOKMARK, eFODUAntennaConnectionType, eFODUAntennaStatus, eFODUAntennaTXMode, eFODUATDDMax, eFODUATDDMin,
                eFODUCBW_ATDDConflict, eFODUCBW_ATDDMax, eFODUCBW_ATDDMin, eFODUChatInputData, eFODUChatOutputData, eFOduDisableSrvOnVlanProtocol,
                eFODUDistanceStr, eFODUGbESupported, eFODULicenseKey, eFODUMaxMIR, eFOduPreferedChannels, eFODURXPowerA, eFODURXPowerB,
                eFODUSerialNumber, eFODUSNMP_Support, eFODUSpecAvgAnt_A, eFODUSpecAvgAnt_B, eFODUSpecFreq, eFODUSpecIsAvailable, eFODUSpecIsCaced,
                eFODUSpecIsRadarDetected, eFODUSpecIsScanned, eFODUSpecLastAnt_A, eFODUSpecLastAnt_B, eFODUSpecLastCacTimestamp, eFODUSpecMaxAnt_A,
                eFODUSpecMaxAnt_B, eFODUSpecNumOfChannels, eFODUSpecOperState, eFODUSpecRadarTimestamp, eFODUSpecTimestamp, eFOduSyncLossThreshold,
                eFOduTelnetEnable, eFODUWISupported, eFPortAttachmentVlanSupported, eFProductName, eFRadar_Configuration,
                eFRadar_LastDetectedFrequency, eFRadar_LastDetectedRadarType, eFRadar_LastDetectedTime, eFrameLength, eFRING_LINK_MODE,
                eFRING_MAX_ALLOWED_TIME, eFRING_MIN_TIME_FOR_RECOVERY, eFRING_VLAN_IDS, eFRINGSUPPORT, eFSpectrumTable_Compress, eFSpectrumTimeout,
                eFSysUpTime, eFTDMTypeEval, eFTRAP_HOST_MODEL, eFTRAP_HOST_PASSWORD, eFTRAP_HOST_USER, eFVLAN_TAGGING_EGRESS_MODE,
                eFVLAN_TAGGING_EGRESS_MODE_BOOKMARK, eFVLAN_TAGGING_INGRESS_MODE, eFVLAN_TAGGING_INGRESS_MODE_BOOKMARK,
                eFVLAN_TAGGING_LAN1_FILTERED_VIDS, eFVLAN_TAGGING_LAN1_UNTAGGED_VIDS, eFVLAN_TAGGING_LAN2_FILTERED_VIDS,
                eFVLAN_TAGGING_LAN2_UNTAGGED_VIDS, eFVLAN_TAGGING_SFP_FILTERED_VIDS, eFVLAN_TAGGING_SFP_UNTAGGED_VIDS, eFVlanEgressModeOduPerPort,
                eFVlanFilterOduPerPort, eFVlanIngressModeOduPerPort, eFVlanProivderTagModeOduPerPort, eFVLANTAGGING_SUPPORT,
                eFVLANTAGGINGPORTDEFVID, eFVLANTAGGINGSUPPORT_BOOKMARK, eFVlanTagModeOduPerPort, eHSSCommunicationEnabled, eHSSDistance,
                eHssEthernetVlanId, eHssEthernetVlanPriority, eHSSHubDelay, eHSSLock, eHSSNominalDistance, eHssOnTheEthernetMessageStatus,
                eHssOnTheEthernetMessageType, eHSSProtocolVersionSupported, eHSSRead, eHSSRSWHWMismatch, eHSSSiteHWVersion, eHSSSiteMinInt,
                eHSSSiteRSWVersion, eHSSSiteSWVersion, eHSSSyncAlgoType, eHSSSyncCoarseStatus, eHSSSyncLossRatio, eHSSSyncProtoDesired,
                eHSSSyncProtoOTA, eHSSSyncProtoOTE, eHSSSyncState, eHSSSyncStatusEth, eInbandResults, eInbandSpecAnalysysControl, eLicenseKey,
                eLowRelativeBW, eLowRelativeRelTimeframe, eLowTTLRelTimeFrame, eLowTTLThreshold, eMeasurementInterval, eNormalRelativeBW,
                eNormalRelativeRelTimeFrame, eNormalTTLRelTimeFrame, eNormalTTLThreshold, eOduMaxAge, eRemoteTransmitDirectionFrequency,
                eRemoteTransmitDirectionIF, eRssiPowerThreshold, ESN, eSnrIndex, eSpecAnalysisMaxAge, eSyncLossActivation, eTDMCurrentErrors,
                eTDMEvaluationState, ETH_LINE_INTERFACE, ETH_PORT_ADMIN_STATUS, ETH_PORT_FAIL_ACTION, ETH_PORT_OPER_STATUS,
                ETHERNET_PORT_ADMINISTRATIVE_STATE, ETHERNET_PORT_FAILURE_ACTION, eTransmitDirectionFrequency, eTransmitDirectionIF,
                eTransmitDirectionTfi, eUnKnown, EXT_ALARM_ADMIN_STATE, EXT_ALARM_COUNT, EXT_ALARM_STATUS, EXT_ALARM_TEXT,
                EXTERNAL_ALARM_ADMINISTRATIVE_STATE, EXTERNAL_ALARM_INPUT_TEXT, FACTORY_FALSE_RADAR_TYPES, FALSE_RADAR_REENABLE_DYNAMIC_CONTROL,
                FEEDER_LOSS, FRAME_FILL_MODE, GENERAL_COOKIE, generalCookie, GSS_Active, GSS_Altitude, GSS_GPSTime, GSS_Lat, GSS_Long,
                GSS_NumOfSatellites, GSS_TxPhase, HistoryEventsCounter, HistoryInterval, HistorySeverity, HistoryText, HSBSwitchIndication,
                HSBSwitchReason, hss_cdma_sync_pulses_generator_current_operation_status, hss_cdma_sync_pulses_generator_current_pulse_type,
                hss_cdma_sync_pulses_generator_desired_pulse_type, hss_delay_to_ehsm, hss_dwncnv_clock_sync_current_opr_state,
                hss_dwncnv_clock_sync_current_sync_status, hss_dwncnv_clock_sync_desired_opr_state, hss_ehsm_eth_vlan_tag, hss_ehsm_ip_address,
                HSS_ETHERNET_DESIRED_SYNC_PROTO, HSS_ETHERNET_DOMAIN_ID, HSS_ETHERNET_VLAN, hss_ieee1588_current_sync_status,
                hss_ieee1588_desired_synchronization_protocol, hss_ieee1588_domain_id, hss_ieee1588_supported_synchronization_protocol,
                HSS_sync_acquisition_seconds, HSSAqusitionSeconds, HSSDesiredExtPulseType,
                // 019's CDeviceReflection writes the HSS desired state and pulse type that the 2000 unit's site monitor handles.
                HSSDesiredOperatingState = hss_dwncnv_clock_sync_desired_opr_state, HSSDesiredRFPValue = hss_cdma_sync_pulses_generator_desired_pulse_type,
                /// <summary>
                /// Same pinning after two aliases. HSSDesiredOperatingState and HSSDesiredRFPValue
                /// would have been HSSDesiredExtPulseType + 1 and + 2, so hssExtPulsesStatus
                /// resumes at + 3.
                /// </summary>
                hssExtPulsesStatus = HSSDesiredExtPulseType + 3, HSSExtPulseStatus, HSSExtPulseType, hssExtPulseType, hssExtSync, HSSOperState, HUB_BRIDGE_MODE, IDU_AGING_TIME,
                IDU_DETECTION_MODE, IDU_VLAN_MODE, iduMonitor_changesCounter, iduOpo_configuration_mode, iduOpo_configuration_operation_status,
                IfIndex, INIT_BUZZER_ADMIN_STATE, INIT_MAJOR_AGENT_VERSION, INIT_MINOR_AGENT_VERSION, INIT_NUM_OF_ETH_PORTS, INIT_NUM_OF_LAN_PORTS,
                INIT_READ_COMMUNITY, INSTALL_FREQUENCE_AND_BANDWIDTH, installation_aairRssBalance, installation_aairTpcCurPower,
                installation_aairTpcDesPower, INTERNAL_DESIRED_TRUNKS_NUM, LATFreq, LICENSE_KEY, LINE_IMPEDANCE,
                line_statistics_line_current_blocks, line_statistics_line_current_high_blocks, line_statistics_line_drops,
                line_statistics_line_state, line_statistics_line_tdmType, line_statistics_lines_allocated, LINK_DISTANCE, LINK_ID, LINK_LOCK_STATE,
                link_mode, LINK_RESYNCH, LINK_RESYNCHRONIZE, LinkStatus, LinkStatusAttr, LOCAL_SysDescr, LOCAL_SysName, LOCAL_SysObjectID,
                LogicalLinkId, LogicalLinkIdRemoteConfiguration, ManagementVlanId, ManagementVlanPriority, MAX_ANTENNA_GAIN, MAX_ETH_INFO_RATE,
                /// <summary>
                /// ObjFieldChatRemoteIsTyping points forward to TYPING_IN_PROCESS.
                /// ObjFieldIDU2000Data is then pinned to NTPServerOffset + 2, skipping the alias's
                /// slot.
                /// </summary>
                MAX_ETHERNET_RATE, MIN_ANTENNA_GAIN, MIN_TX_POWER, NTPServerIP, NTPServerOffset, ObjFieldChatRemoteIsTyping = TYPING_IN_PROCESS, ObjFieldIDU2000Data = NTPServerOffset + 2,
                /// <summary>
                /// The ODU_VLAN_* names alias eFVlan*OduPerPort members declared earlier, five
                /// aliases in a row across this and the next line.
                /// </summary>
                ODU_ATDDCurrent, ODU_ATDDDesired, ODU_ATDDMaximum, ODU_ATDDMinimum, ODU_CBWATDDMaximum, ODU_CBWATDDMinimum, ODU_VLAN_EGRESS_MODE = eFVlanEgressModeOduPerPort,
                ODU_VLAN_EGRESS_PROV_TAG = eFVlanProivderTagModeOduPerPort, ODU_VLAN_EGRESS_TAG = eFVlanTagModeOduPerPort, ODU_VLAN_FILTER_SELECT = eFVlanFilterOduPerPort,
                /// <summary>
                /// Five aliases follow ODU_CBWATDDMinimum, so ODUProductName resumes at
                /// ODU_CBWATDDMinimum + 6. It does not repeat the value of a member whose name an
                /// alias borrowed.
                /// </summary>
                ODU_VLAN_INGRESS_MODE = eFVlanIngressModeOduPerPort, ODUProductName = ODU_CBWATDDMinimum + 6, ODUReset, ODUSetMode,
                OduSetMode, ODUVlanId, ODUVlanPriority, OPERATION_MODE, Planning, PORT_CONNECTIONS_CONFIGURATION, port_vlanSupportedStatus,
                POS_SERVICES_REMAINING_RATE, POS_SERVICES_TRUNK_COST,
                // 019's 2000 site reflector writes the preferred channels as PREFERRED_RF_CHANNEL_LIST, which the table maps as eFOduPreferedChannels.
                PREFERRED_RF_CHANNEL_LIST = eFOduPreferedChannels, ProductID = POS_SERVICES_TRUNK_COST + 2, ProductType, ProtectionSwitchingMode,
                // 019's 2000 site reflector writes the QoS dialog's values under these names, which the table maps as eFODU_QOS_*.
                QOS_DSCP_PRIORTIES = eFODU_QOS_DiffServ_Set, QOS_MODE = eFODU_QOS_Mode, QOS_PCP_PRIORTIES = eFODU_QOS_Vlan_Set, QOS_Q_MIR = eFODU_QOS_MIR,
                /// <summary>
                /// Five QOS_* aliases follow ProtectionSwitchingMode, so radio_aair_antenna_type is
                /// pinned to ProtectionSwitchingMode + 6.
                /// </summary>
                QOS_Q_WEIGHT = eFODU_QOS_Weight, radio_aair_antenna_type = ProtectionSwitchingMode + 6, radio_aair_current_tx_power,
                radio_aair_max_eirp, radio_opo_set_mode, radio_total_tx_power, rfpCfmLower, rfpFreqRange, rfpIsOnDemandSupporting, RfpTable,
                RING_ID, RING_LINK_MODE, RING_MAX_ALLOWED_TIME_FROM_LAST_RPM, RING_MIN_REQUIRED_TIME_FOR_RECOVERY, RingIDs,
                RingMaxAllowedTimeFromLastRPM, RingMinTimeRequiredForRecovery, RingRPLLinkMode, RingRPLMinLinkState, RingVLANID, rpl_status,
                RxRfFreq, SerialNumber, SiteName, SNMP_MODE, SNMPsysContact, SNMPsysName,
                // 019's 2000 site reflector writes the spectrum view's Start/Stop as SPECTRUM_ANALYSIS_OPERATION, which the table maps as eFODUSpecOperState.
                SPECTRUM_ANALYSIS_OPERATION = eFODUSpecOperState, SPECTRUM_ANALYSIS_TIMEOUT = SNMPsysName + 2,
                /// <summary>
                /// SWITCH_SUB_BAND aliases eFCOMBO_SWITCH_BAND. SwitchTaggingModeLANPortA resumes
                /// at SPECTRUM_ANALYSIS_TIMEOUT + 2, just as that name itself resumed at
                /// SNMPsysName + 2.
                /// </summary>
                SWITCH_SUB_BAND = eFCOMBO_SWITCH_BAND, SwitchTaggingModeLANPortA = SPECTRUM_ANALYSIS_TIMEOUT + 2, SwitchTaggingModeLANPortB, SwitchTaggingModeSFPPort, SwitchTaggingNativeVLAN,
                SwitchVlanTagging, SYNC_LOSS_THRESH, SYS_UP_TIME, SYSUP_TIME, TDM_CURRENT_TX_CLOCK, TDM_JB_DEFAULT_SIZE, TDM_JB_EVAL_SIZE,
                TDM_JB_MAX_SIZE, TDM_JB_MIN_SIZE, TDM_JB_SIZE, TDM_JITTER_BUFFER_SIZE, TDM_JITTER_BUFFER_SIZE_EVAL, TDM_LINE_CODING, TDM_LOOPBACK,
                TDM_TRUNK_TYPE, TDM_TRUNK_TYPE_EVAL, TDM_TX_CLOCK_AVAILABLE_STATE, TDMBackupLink, TDMBackupMode, TDMInterfaceLoopback,
                TelnetEnable, telnetFlag, TimingSource, TX_CLOCK_STATE, TX_POWER_ENABLED, TX_POWER_VALUE, TxRfFreq, type_configuration,
                type_initial_configuration, type_monitor, TYPING_IN_PROCESS, VLAN_EGRESS_MODES, VLAN_ID, VLAN_INGRESS_MODES,
                VLAN_LAN1_FILTERED_VIDS, VLAN_LAN1_UNTAGGED_VIDS, VLAN_LAN2_FILTERED_VIDS, VLAN_LAN2_UNTAGGED_VIDS, VLAN_MEMBERSHIP_PORT_ATTRIBUTE,
                VLAN_MEMBERSHIP_STATE, VLAN_MEMBERSHIP_TAG_PARAMS, VLAN_MEMBERSHIP_UNTAGGED_HANDLE, VLAN_MEMBERSHIP_VID, VLAN_PORT_DEF_VID,
                VLAN_PRIORITY, VLAN_SFP_FILTERED_VIDS, VLAN_SFP_UNTAGGED_VIDS, VLANTagging, WI_SUPPORT_STATE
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
                eTDMLineCodingAMI   = 5,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                AMI = eTDMLineCodingAMI, AMI_TDM = eTDMLineCodingAMI, B8ZS = eTDMLineCodingB8ZS, B8ZS_TDM = eTDMLineCodingB8ZS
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
                Lan2Sfp = 4,
                // Names callers use: new values go on from the last; a name for a declared member takes its value.
                LAN1_LAN2 = Lan1Lan2, LAN1_SFP = Lan1Sfp, LAN2_SFP = Lan2Sfp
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
			VeryHigh = 3,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			Authentication = 4, AuthenticationAndEncryption = 5, Disable = 6, PreSharedKey = 7, PublicKeyInfrastructure = 8, Secured = 9,
			/// <summary>
			/// Very_High equals VeryHigh (3), not a fourth level.
			/// </summary>
			Very_High = VeryHigh
		}

		/// <summary>
		/// Operating statuses start at 1, so the default value 0 has no name. Disable is an alias
		/// of Off (4).
		/// </summary>
		public enum Aes256Statuses : int
		{
			NotOperating = 1,
			PartlyOperating = 2,
			Operating=3,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			Off = 4,
			Disable = Off,
		}
		#endregion

			#region Quality
		/// <summary>
		/// Implicit numbering from 0: ReadyForUpload is 0 and Done lands on 15. Inserting a line in
		/// that run would shift Done and the names before 16 until a value collided with
		/// AnotherTerminalAuthenticated.
		/// </summary>
		public enum UploadMobilitySettingsStatus: int
		{
			/// <summary>
			/// ReadyForUpload is 0, so a fresh variable of this type already reads as ready.
			/// </summary>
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
			Done,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			AnotherTerminalAuthenticated = 16, DetectionFailed = 17, DEVICE_HAS_HIGHER_VERSION = 18, DONE_SUCCESSFULLY = 19,
			DYNAMIC_BANDWIDTH_ALLOCATION_LIMIT = 20, ErrorDuringProcess = 21, FinishWithError = 22, FtpFailureOnDeviceGet = 23,
			MOBILITY_DISABLED = 24, OK = 25, OldDeviceNotSupported = 26, PRODUCT_VERSION_MISMATCH = 27, ProductNotSupported = 28,
			ProjectTypeKnown = 29, REACHED_MAX_REGISTERED_DEVICES = 30, Success = 31, UPLOAD_DID_NOT_SUCCEED = 32, UPLOAD_IN_PROGRESS = 33,
			UPLOAD_WRONG_RESPONSE = 34, WrongOperationMode = 35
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
			Enabled = 0x03,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			NotSupported = 4, On = 5, Ready = 6, Unsupported = 7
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
			NotSupported = 0x07,					
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			Init = 8, NeitherIsSupported = 9, SyncEPerfOverProposedToOverTheAirNotAvailable = 10, Unsupported = 11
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
			NotSupported = 0x04,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			Error = 5, Init = 6, OverProposed1588PerfNotAvailable = 7, Unsupported = 8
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
			Limited = 0x04,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			CONNECTED = Connected, Disabled1 = 5, Ok = 6, Passive = 7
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
            /// <summary>
            /// none is -1 and sits below unknown at 0, the default value. Enable (6) and Enabled
            /// (3) are different values.
            /// </summary>
            none = -1,
            unknown = 0x00,
            MandatoryDisabled = 0x01,
            Disabled = 0x02,
            Enabled = 0x03,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            Basic = 4, EC = 5, Enable = 6, Enhanced = 7, eSnoopingDuplicationDrop = 8, Off = 9
        }

        public enum Authenticator8021X : int
        {
            /// <summary>
            /// enabled is an alias of Enabled (3). Off is 7, separate from Disabled (2).
            /// </summary>
            Undefined = 0x00,
            MandatoryDisabled = 0x01,
            Disabled = 0x02,
            Enabled = 0x03,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            Authenticator_mode_8021x = 4, enabled = Enabled, External = 5, In_Band = 6, Off = 7, Out_Band = 8, WirelessAssistIP = 9
        }
		#endregion

        #region  Radius Authentication

        /// <summary>
        /// validation process results
        /// </summary>
        public enum RadiusUserAccessValidationResults : int
        {
            /// <summary>
            /// None is 0 and therefore the default. Passed (4) and Success (1) are separate values,
            /// as are Failed (3) and Timeout (2).
            /// </summary>
            RadiusUserAccessValidationNone = 0x00,
            RadiusUserAccessValidationSuccess = 0x01,
            RadiusUserAccessValidationTimeout = 0x02,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            Failed = 3, Passed = 4
        }
        #endregion

		#region DHCP Relay Agent
		/// <summary>
		/// Types of DHCP/PPPoE filters 
		/// </summary>
		public enum DhcpPpoeFiltering : int
        {
			/// <summary>
			/// Select at -1 sits below the real filters; NoFiltering is 0 and the default. Disabled
			/// (10) and None (12) are values of their own.
			/// </summary>
			Select = -1,
			NoFiltering = 0x00,
			PPPoE = 0x01,
			Server = 0x02,
			Client = 0x03,
			ServerAndClient = 0x04,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			AllowAll = 5, AllowDhcp = 6, BlockPppoeOnly = 7, BlockPppoeReplyToDhcp = 8, DhcpOnly = 9, Disabled = 10, Enabled = 11, None = 12,
			NotConfigured = 13, PppoeGrePreConfigOnly = 14, PppoeGreTauOnly = 15, PppoeOnly = 16, Relay = 17
        }

		/// <summary>
		/// Types of circuit ID sources
		/// </summary>
		public enum CircuitIdSource : int
        {
			/// <summary>
			/// The Hbs* sources are 1 to 3. MacAddress, Name and SerialNumber are separate values 4
			/// to 6, not aliases of them.
			/// </summary>
			Undefined = 0x00,
			HbsMacAddress = 0x01,
			HbsName = 0x02,
			HbsSerialNumber = 0x03,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			MacAddress = 4, Name = 5, SerialNumber = 6, unknown = 7
        }

		/// <summary>
		/// Types of remote ID soureces
		/// </summary>
		public enum RemoteIdSource : int
        {
			/// <summary>
			/// Same shape for the Hsu* sources: MacAddress (4) does not equal HsuMacAddress (1).
			/// </summary>
			Undefined = 0x00,
			HsuMacAddress = 0x01,
			HsuName = 0x02,
			HsuSerialNumber = 0x03,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			MacAddress = 4, Name = 5, SerialNumber = 6, unknown = 7
        }

		/// <summary>
		/// Types of NAS identifier convention
		/// </summary>
		public enum NasIdentifierConvention : int
        {
			/// <summary>
			/// DeviceLocation (2) and Location (3) are different values, and Undefined (0),
			/// NasIdUndefined (6) and Unknown (8) are three distinct values.
			/// </summary>
			Undefined = 0x00,
			DeviceName = 0x01,
			DeviceLocation = 0x02,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			Location = 3, Mac = 4, MacBased = 5, NasIdUndefined = 6, None = 7, Unknown = 8
        }
		
		/// <summary>
		/// Types of PPPoE filter types
		/// </summary>
		public enum PpoeFiltering : int
        {
			/// <summary>
			/// None is 0. Disable (1) and Disabled (6) are distinct, so a test against one does not
			/// match the other.
			/// </summary>
			None = 0x00,
			Disable = 0x01,
			Enable = 0x02,
			// Names callers use: new values go on from the last; a name for a declared member takes its value.
			AllowAll = 3, AllowDhcp = 4, BlockAll = 5, Disabled = 6, Pppoe = 7
		}
		#endregion

        public enum HsuDelaySensitivities : int 
        {
            /// <summary>
            /// Insensitive (2) is the value CpeOperationCmd.ToString always writes as the last
            /// field of both Gen4 registrations. NotSensitive is 5, a different value.
            /// </summary>
            none = -1,
            Unknown = 0,
            Sensitive = 1,     
            Insensitive = 2,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            BestEffort = 3, DYNAMIC = 4, NotSensitive = 5
        }

        public enum HsuResourceTypes : int
        {
            /// <summary>
            /// none (-1), Unknown (0) and undefined (3) are three distinct values. ToString writes
            /// the integer, so BE goes out as "2".
            /// </summary>
            none = -1,
            Unknown = 0,
            AA = 1,
            BE = 2,
            undefined = 3,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            ABR = 4, AlwaysAvailable = 5, Assured = 6, BestEffort = 7, CIR = 8, DataResource = 9, eRegularCpe = 10, Extended = 11, GEN_IV = 12,
            /// <summary>
            /// None aliases none (-1). BestEffort (7) is not BE (2), and ResidentialHsu here is 15,
            /// not the MobilityTypes member of that name.
            /// </summary>
            None = none, ReqBestEffort = 13, ReqCIR = 14, ResidentialHsu = 15, ResourceBlocks = 16, Throughput = 17, Unassigned = 18,
            Volume = 19, PacketSwitch = 20
        }

        public enum MobilityLevels : int
        {
            /// <summary>
            /// A to D are 1 to 4; ToString writes them as those integers in the mobile
            /// registrations.
            /// </summary>
            Unknown = 0,
            A = 1,
            B = 2,
            C = 3,
            D = 4,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            BTS = 5, Critical = 6, eBest = 7, eFixed = 8, eGood = 9, eHighMobility = 10, eMedium = 11, eMediumMobility = 12, ePoor = 13,
            /// <summary>
            /// High aliases C (3), so a level of 3 from a unit matches both C and High.
            /// </summary>
            eSlowMobility = 14, High = C, Level1 = 16, Level2 = 17, Level3 = 18, Level4 = 19, LevelA = 20, LevelB = 21, LevelC = 22,
            LevelD = 23,
            // The mobility settings' levels (009 SectorDataLayer) are compared with the units' levels (1 to 4).
            Low = A, Medium = B, NotConnected = 25, Stop = 26, Ultra = D
        }

        public enum MobilityTypes : int
        {
            /// <summary>
            /// Fixed to UlcResidential are 1 to 8. The mobile registrations write the integer, e.g.
            /// Transportation as 4.
            /// </summary>
            Unknown = 0,
            Fixed = 1,
            Nomadic = 2,
            Mobile = 3,
            Transportation = 4,
            ObsolteSegev = 5,
            Residential = 6,
            UlcEnterprice = 7,
            UlcResidential = 8,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            Bicycle = 9, Car = 10, CPEl1 = 11, CPEl2 = 12, eFixedHsu = 13, eMobile = Mobile, eNomadic = Nomadic, eRoamingHsu = 14, Fast = 15,
            /// <summary>
            /// Master, like eMobile, equals Mobile (3). eNomadic equals Nomadic (2).
            /// </summary>
            Fixed_ULC = 16, Highways = 17, Hub = 18, Hybrid39 = 19, Hybrid39_20Mhz = 20, InvalidMinorType = 21, InvalidType = 22, Master = Mobile,
            MGM = 24, MobileCpeMode = 25,
            // The upload window's two types are the mobility settings file's (009 SectorDataLayer collects Residential and Mobile),
            // and the upload's levels structure (009 BtsUploadConfiguration) keeps them as the unit reports the registered ones.
            MOBILITY = Mobile, mobility = MOBILITY, MobilityType_Fixed = 27, MobilityType_Mobile = 28,
            /// <summary>
            /// NOMADIC equals Residential (6), not Nomadic (2), so NOMADIC == eNomadic is false.
            /// S2SA and Slave are 6 as well.
            /// </summary>
            MobilityType_Nomadic = 29, MultiMode = 30, NOMADIC = Residential, Normal = 31, NotApplicable = 32, PIAA = 33, Portable = 34,
            Professional = 35, Regular = 36, Remote = 37, Reserved = 38, ResidentialHsu = 39, RR = 40, S1SA = Mobile, S2SA = Residential, Slave = Residential,
            Vehicular = 44, WirelessResidential = 45
        }

        public enum eCapacityDirection : int
        {
            /// <summary>
            /// Values start at 1, so default(eCapacityDirection) is an unnamed 0.
            /// </summary>
            eUndefined = 1,
            eLow = 2,
            eHigh = 3,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            CORRECT = 4, eASymmetrical = 5, EQUALIZATION = 6, REMOTE_SITE = 7, REVERSE = 8
        }

        public enum eConfigPages:int
        {
            /// <summary>
            /// Page ids with SystemPage at 0 as the default. Several names differ only in case,
            /// such as IGMP (88) and Igmp (89), or SYSTEM (127) and System (128), and are separate
            /// values.
            /// </summary>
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
            CpeAutomaticRealignmentConfig = 28,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            AccountManagement = 29, ACS = 30, Administration = 31, ANTENNA = 32, Antenna = 33, AntennaTx = 34, Asymmetric = 35, ATPC = 36,
            AtpcPage = 37, Authorization = 38, Automatic = 39, AutoRealigmentPage = 40, BLeConfigPageFactory = 41,
            BLeConfigPageOperations = 42, BtsGlobalData = 43, CHANNEL_MNGR = 44, Channels = 45, ClockSync = 46, CONFIG_PAGE_ANTENNA = 47,
            CONFIG_PAGE_DATE_TIME = 48, CONFIG_PAGE_ETHERNET = 49, CONFIG_PAGE_FALSE_RADAR = 50, CONFIG_PAGE_GHZ = 51, CONFIG_PAGE_GLOBAL = 52,
            CONFIG_PAGE_IP = 53, CONFIG_PAGE_MANAGEMENT = 54, CONFIG_PAGE_PRODUCT = 55, CONFIG_PAGE_RSS = 56, CONFIG_PAGE_SECURITY = 57,
            CONFIG_PAGE_SYSTEM = 58, CONFIG_PAGE_VLAN = 59, CONFIG_PAGE_WIFI_CONFIG = 60, ConnectionConfig = 61, cpHssConfig = 62,
            cpSystemEnvConfig = 63, DATA_RATE = 64, DataTime = 65, DATE_TIME = 66, DateAndTime = 67, DateTime = 68, eSysPage = 69,
            eSystem = 70, EthData = 71, Ethernet = 72, Ethernet_Link = 73, EthernetAsym = 74, EthernetConfig = 75, EthernetManagement = 76,
            ethernetSettings = 77, FALSE_RADAR = 78, General = 79, GLOBAL = 80, GlobalConfiguration = 81, GlobalDataPage = 82, Hss = 83,
            /// <summary>
            /// ICS points forward to Monitoring (101). The next explicit number goes from 86 to 88,
            /// so no member has 87.
            /// </summary>
            hss = 84, HssSetting = 85, HssSync = 86, ICS = Monitoring, IGMP = 88, Igmp = 89, IGMPConfig = 90, IP_PARAMS = 91, IPAdress = 92,
            IpParams = 93, IpSetting = 94, License = 95, LinkStatus = 96, MANAGEMENT = 97, Management = 98, Mobility = 99,
            ModulesAntenna = 100, Monitoring = 101, MP = 102, NetworkConfig = 103, PAGE_INI_ATPC = 104, PAGE_INI_CHANNEL_MANAGER_HR = 105,
            PAGE_INI_GLOBAL_DATA_BTS = 106, PAGE_INI_INIWIMAX_CPE_BTS = 107, pgAntenna = 108, PRODUCT = 109, Product = 110, ProductData = 111,
            Protocols = 112, PwrCtrl = 113, QoS = 114, QoSBts = 115, QosBts = 116, QosPage = 117, RadarDetectionEvents = 118, Radius = 119,
            RADIUS_SETUP = 120, RadiusDotx = 121, RSS = 122, SECURITY = 123, Security = 124, SupportAccess = 125, SyncService = 126,
            SYSTEM = 127, System = 128, SystemConfig = 129, SystemInfo = 130, UI_BTS = 131, VLAN = 132, Vlan = 133, VlanConfig = 134,
            VLANManagement = 135, VlanPage = 136, WIFI_CONFIGURATION = 137, WiFiCnfg = 138, WiFiConfig = 139, WiFiConfigPage = 140,
            WiFiDetails = 141, WiMax = 142, WiMaxPage = 143
        }

        public enum eCpeStates : int
        {
            /// <summary>
            /// Link states 1 to 8. Default 0 has no name.
            /// </summary>
            linkOff = 1,
            violated = 2,
            unregistered = 3,
            registered = 4,
            authenticationError = 5,
            swUpgradeRequired = 6,
            registeredPassive = 7,
            registeredAlp = 8,
            // Names callers use: new values go on from the last; a name for a declared member takes its value.
            // The HSU list's twins of 016 CpeRemoteCommandsService take the link byte as DeviceMonitorViewModelBase reads it:
            // CpeRegistered is its Unregistered, CpeRegistering its Registered, CpeUnregistered its Disconnected (a registered HSU off link).
            // 009 SectorDataLayer's registered-HSU filters take it too: Link is registered, LinkRestricted registeredAlp (both carry traffic, as
            // 016's ThroughputValueConverter reads them), RegistrationInProcess swUpgradeRequired (linked, not yet registered; a software-upgrade target).
            Aborted = 9, AcqEst = 10, ACQUIREDSTATS = 11, Active = 12, Alarm = 13, BEACON_ON_LOCKED = 14, BEACON_ON_MAX = 15, BeaconEst = 16,
            BOOT = 17, CLOSED = 18, Cnaf = 19, CommNetworkEntryWithAuth = 20, ConfiguredDisabled = 21, ConfiguredEnabled = 22, Connected = 23,
            ConnectedToMobility = 24, CPE_DEREGISTERED = 25, CPE_DISABLED = 26, CPE_LINK = 27, CPE_REGISTERED = 28, CPE_STATE_L3_up = 29,
            /// <summary>
            /// CpeRegistered equals unregistered (3) while CPE_REGISTERED is its own value 28.
            /// Comparing against one does not match the other.
            /// </summary>
            CPE_STATE_modem_up = 30, CPE_WAIT_DPP = 31, CpeRegistered = unregistered, CpeRegistering = registered, CpeRegPassive = 33,
            CPEStateFailedACM = 34, CPEStateFullMode = 35, CPEStateHWErrorMode = 36, CpeUnregistered = linkOff, Created = 38, DataLink = 39,
            DataLinkRestricted = 40, DEEP_IDLE = 41, DEEP_OPERATIONAL = 42, Disassociated = 43, DISASSOCIATED_LOST_SYNC = 44,
            Disconnected = linkOff, DISSASSOCIATED = 46, Down = 47, E_STATE_ACTIVE = 48, eCDiscon = 49, eCDown = 50,
            enDSOper_WIMACI_LINK_STATUS_LINKED = 51, eRegistered = registered, eRegisteredPassive = registeredPassive, eRegPassive = 52,
            eUp = 53, FailedRegistration = 54, FailedRf = 55, HBSstandby = 56, HsuModeChange = 57, IDLE = 58, Idle = IDLE, IDLE_LINK = 59,
            /// <summary>
            /// Link, Service, REGISTERED, Registered and stHBS_IN_SERVICE all equal registered (4).
            /// LinkUp equals LINK_UP (70), which is not eUp (53).
            /// </summary>
            IN_REGISTRATION = 60, InheritedFromBts = 61, Inhibited = 62, Init = 63, InReset = 64, Installation = 65, Link = registered,
            LINK_ATTEMPTED = 67, LINK_OFF = linkOff, LINK_SENDING_DATA = 68, LINK_STARTING = 69, LINK_UP = 70, LINK_WAIT_RESPONSE = 71,
            LinkDown = 72, LINKOK = 73, LinkRestricted = registeredAlp, LinkSync = 75, LinkUp = LINK_UP, LOCKED = 76, LogoutPending = 77, Low_Power = 78,
            Low_Security = 79, LS_DOWN = 80, NoConnectivity = 81, NOT_REGISTERED = 82, NotOperational = 83, NotResponding = 84, NotSynced = 85,
            /// <summary>
            /// OPERATIONAL, Operational and operational are all 89. OperationalLimited (91) and the
            /// other Operational* names are separate values.
            /// </summary>
            Off = 86, Offline = 87, Online = 88, OPERATIONAL = 89, Operational = OPERATIONAL, operational = OPERATIONAL, OperationalArq = 90,
            OperationalLimited = 91, OperationalNoArq = 92, pendingNetworkID = 93, POWER_UP = 94, PreRegistered = 95,
            Previously_Registered = 96, Provisioned = 97, REGISTERED = registered, Registered = registered, RegisteredActive = 98,
            RegisteredAndPassive = 99, RegisteredPassive = registeredPassive, RegisteredRecovery = 100, RegisteredReset = 101,
            RegisteredResuming = 102, RegisteredSuspending = 103, REGISTRATION = 104, RegistrationInProcess = swUpgradeRequired, RegistrationPassive = 106,
            RegNotPermitted = 107, Relinking = 108, REREGISTERED = 109, RestaringRf = 110, RF_SWEEP = 111, RfOff = 112, SCAN = 113,
            ScanOrLinkUp = 114, Service = registered, ServiceDown = 116, ServiceOff = 117, ServiceUp = 118, Shutdown = 119, STATE_ACTIVATED = 120,
            StgRegistered = 121, stHBS_IN_SERVICE = registered, stINITIALIZING = 123, stProvisioning = 124, stProvisioningFault = 125,
            Suspended = 126, SYNCH_START = 127, TDM_NO_REGIS = 128, TDM_RESET = 129, TestingRegistered = 130, TX_ON = 131, UnderReset = 132,
            /// <summary>
            /// Up chains through eUp to 53. UNREGISTERED and Unregistered equal unregistered (3).
            /// </summary>
            UNREGISTERED = unregistered, Unregistered = unregistered, Up = eUp, WAIT_BTS_DATA = 133, WAIT_CPE_DATA = 134
        }
        /// <summary>
        /// Event ids of the device state machines that mean the unit stopped answering. Compared
        /// with TransitionCompletedEventArgs.EventID: ConnectionOff is 0 in BtsEventID,
        /// CpeDirectEventID and SyncEventID; a remote unit has no connection of its own, so its
        /// timeout is CpeRemoteEventID.LinkOff (1).
        /// </summary>
        public enum MPBLEvents : ushort
        {
            /// <summary>
            /// The underlying type is ushort, so each name compares with a ushort event id
            /// directly. Three of the four names share 0.
            /// </summary>
            BLEvent_Bts_CommTimeout = 0,
            BLEvent_Direct_CommTimeout = 0,
            BLEvent_SyncAndDevice_CommTimeout = 0,
            BLEvent_Remote_CommTimeout = 1
        }

        /// <summary>
        /// Index passed to SetAttributeData when the attribute is a scalar: it becomes the ".0"
        /// suffix of the OID.
        /// </summary>
        public enum eMPInterruptAtts : int
        {
            noAttribute = 0
        }

        /// <summary>
        /// Which copy of a value a set writes; the new value of a scalar goes to index 0.
        /// </summary>
        public enum DataClass : ushort
        {
            New = 0
        }

        /// <summary>
        /// Resource type of a registered subscriber in the unit's config string (0 = none).
        /// </summary>
        public enum eResourceType : int
        {
            /// <summary>
            /// No member has 0, so 0 stays free for "none" and default(eResourceType) is that
            /// unnamed 0.
            /// </summary>
            WLL_CPE_UNIT = 1,
            TDM_CPE_UNIT = 2
        }

        /// <summary>
        /// Values of the SiteSurveyMode attribute; the sector writes 2 to start site survey on
        /// its units, and the point-to-point link starts antenna alignment the same way.
        /// </summary>
        public enum LinkConfigSiteSurvey : int
        {
            AntAlignment = 2
        }

        /// <summary>
        /// Values of the BtsOpMode attribute: 1 deactivates the base station (BtsCommandsService),
        /// 2 puts it back into service (ConfigurationUploadProvider).
        /// </summary>
        public enum eBTSOperationModeValues : int
        {
            /// <summary>
            /// Same numbers as INACTIVE_MODE (1) and ACTIVE_MODE (2) at the top of the class.
            /// </summary>
            Deactivated = 1,
            Activated = 2
        }

        /// <summary>
        /// Error statuses a response carries (IUIResponse.ErrorStatus is an ErrorStatusSNMP), by
        /// the names callers use: a unit that does not answer is a timeout.
        /// </summary>
        public static class eErrorStatus
        {
            /// <summary>
            /// A const of the enum type, so it can serve as a switch case label. It equals
            /// ErrorStatusSNMP.Timeout, as does DataReceiveError.NoConnectToBS, so both compare
            /// equal.
            /// </summary>
            public const GlobalConsts.ErrorStatusSNMP Offline = GlobalConsts.ErrorStatusSNMP.Timeout;
        }

        /// <summary>
        /// A request to a subscriber that the base station has no route to comes back as no such
        /// name.
        /// </summary>
        public static class eErrStatus
        {
            /// <summary>
            /// A const alias with no value of its own. A response whose ErrorStatus is
            /// NoSuchNameError matches this name.
            /// </summary>
            public const GlobalConsts.ErrorStatusSNMP WRONG_CPE_NO_ROUTE = GlobalConsts.ErrorStatusSNMP.NoSuchNameError;
        }

        /// <summary>
        /// Why data did not arrive: no connection to the base station means the request timed out.
        /// </summary>
        public static class DataReceiveError
        {
            /// <summary>
            /// Equal to eErrorStatus.Offline, since both are ErrorStatusSNMP.Timeout.
            /// </summary>
            public const GlobalConsts.ErrorStatusSNMP NoConnectToBS = GlobalConsts.ErrorStatusSNMP.Timeout;
        }

        /// <summary>
        /// Response codes compared as integers with a response's ErrorStatus.
        /// </summary>
        public enum eRespondCodes : int
        {
            /// <summary>
            /// The enum value is cast to int inside the initializer, which C# accepts for
            /// constants. An int comparison such as (int)status ==
            /// (int)eRespondCodes.snmpReqTimedOut matches exactly the Timeout status.
            /// </summary>
            snmpReqTimedOut = (int)GlobalConsts.ErrorStatusSNMP.Timeout
        }
	}
}
