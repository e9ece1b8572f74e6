/*
 * Models RADIUS configuration as observable, cloneable objects whose members carry a MIB attribute
 * name for each value. RadiusBase holds a server list and an optional accounting-server list;
 * Radius adds authorization and accounting flags, and RadiusAuthentication adds ACL and white-list
 * tables of IP/subnet rows. Each RadiusServerBase subclass fixes in its constructor which
 * MibAttributes names its address, port, secret, connectivity, retry and timeout values map to,
 * and some also fill a second Duplicate set. The Clone methods rebuild the graph by cloning each
 * server and table item, so a copy shares none of those instances with its source.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace WmuxDALImpl
{
    /// <summary>
    /// A DataContractSerializer writes only members marked DataMember, so UserName, Password and
    /// AccountingServers are left out of serialized data. The KnownType attributes let it accept
    /// Radius and RadiusServer instances where the declared type is this class or an IRadiusServer
    /// list entry.
    /// </summary>
    [DataContract(Name = "Radius Base Class", Namespace = "")]
    [KnownType(typeof(Radius))]
    [KnownType(typeof(RadiusServer))]
    public class RadiusBase : LogoFX.Data.Model, IRadiusBase
    {
        public string UserName { get; set; }
        public string Password { get; set; }
        /// <summary>
        /// The protected setter means only this class and its subclasses replace the list, as the
        /// Clone initializers do; outside code can still add and remove items.
        /// </summary>
        [DataMember]
        public List<IRadiusServer> Servers { get; protected set; }
        /// <summary>
        /// This constructor does not create it, so it stays null on a plain RadiusBase or
        /// RadiusAuthentication until something assigns it; Radius creates it in its own
        /// constructor.
        /// </summary>
        public List<IRadiusServer> AccountingServers { get; protected set; }
        [DataMember]
        public WmuxCommonCS.BLConsts.NasIdentifierConvention NasIdentifier { get; set; }

        /// <summary>
        /// Builds a new RadiusBase with fresh lists and a Clone of each server, so the copy holds
        /// no server instance of the source; the credential strings are copied as references.
        /// </summary>
        public IRadiusBase Clone()
        {
            var retVal = new RadiusBase
            {
                UserName = UserName,
                Password = Password,
                Servers = new List<IRadiusServer>(),
                AccountingServers = new List<IRadiusServer>()
            };
            // Servers is used without a null check because the constructor creates it;
            // AccountingServers is checked because RadiusBase never creates it.
            Servers.ForEach(a => retVal.Servers.Add(a.Clone()));
            if (AccountingServers != null)
                AccountingServers.ForEach(a => retVal.AccountingServers.Add(a.Clone()));
            return retVal;
        }

        public RadiusBase()
        {
            // The 2 is only the initial capacity of the list, not a limit on how many servers it
            // can hold.
            Servers = new List<IRadiusServer>(2);
        }
    }

    /// <summary>
    /// Adds authorization and accounting-mode flags on top of RadiusBase. As in the base, members
    /// without DataMember, such as IsInstallConfirmationRequired and IsFeatureAllowed, are not
    /// serialized.
    /// </summary>
    [DataContract(Name = "Radius Class", Namespace = "")]
    [KnownType(typeof(RadiusBase))]
    [KnownType(typeof(WmuxCommonCS.BLConsts.NasIdentifierConvention))]
    public class Radius : RadiusBase, IRadius
    {
        [DataMember]
        public bool AuthorizationEnabled { get; set; }
        [DataMember]
        public bool IsRadiusHsuAccountingMode { get; set; }
        public bool IsInstallConfirmationRequired { get; set; }
        private bool _isFeatureAllowed;
        /// <summary>
        /// The setter is internal, so only code in this assembly can change the value, and each
        /// change raises a property-change notification; the other flags in this class are plain
        /// auto-properties that raise none.
        /// </summary>
        public bool IsFeatureAllowed
        {
            get { return _isFeatureAllowed; }
            internal set 
            { 
                _isFeatureAllowed = value;
                NotifyOfPropertyChange(() => IsFeatureAllowed);
            }
        }

        /// <summary>
        /// Declared with new instead of overriding, so a call through a RadiusBase-typed reference
        /// still runs the base method and returns a plain RadiusBase without these flags. Here
        /// NasIdentifier is carried over, and both server lists are copied item by item.
        /// </summary>
        public new IRadius Clone()
        {
            var retVal = new Radius
            {
                AuthorizationEnabled = AuthorizationEnabled,
                UserName = UserName,
                Password = Password,
                Servers = new List<IRadiusServer>(),
                IsInstallConfirmationRequired = IsInstallConfirmationRequired,
                IsRadiusHsuAccountingMode = IsRadiusHsuAccountingMode,
                NasIdentifier = NasIdentifier,
                AccountingServers = new List<IRadiusServer>()
            };
                // AccountingServers needs no null check here because the Radius constructor
                // creates it for every Radius built through that constructor.
                Servers.ForEach(a => retVal.Servers.Add(a.Clone()));
                AccountingServers.ForEach(a => retVal.AccountingServers.Add(a.Clone()));

            return retVal;
        }

        public Radius()
        {
            // This runs after the RadiusBase constructor, so a new Radius starts with both Servers
            // and AccountingServers as empty lists.
            AccountingServers = new List<IRadiusServer>(2);
        }
    }

    /// <summary>
    /// Adds user-authentication settings: ACL and white-list tables of address rows, plus
    /// permission flags that notify when they change. None of its own members are marked
    /// DataMember, so only the inherited Servers and NasIdentifier are serialized.
    /// </summary>
    [DataContract(Name = "Radius Authentication", Namespace = "")]
    public class RadiusAuthentication : RadiusBase, IRadiusAuthentication
    {
        /// <summary>
        /// The setters are private: the lists are created in the constructor and replaced only
        /// inside Clone.
        /// </summary>
        public List<IAclTableItem> AclItems { get; private set; }
        public List<IWhiteListTableItem> WhiteListItems { get; private set; }

        private bool _isRadiusAuthenticationAllowed;
        public bool IsRadiusAuthenticationAllowed
        {
            get { return _isRadiusAuthenticationAllowed; }
            // The setter is internal, as for IsFeatureAllowed below, while IsAclAllowed has a
            // public setter.
            internal set
            {
                _isRadiusAuthenticationAllowed = value;
                NotifyOfPropertyChange(() => IsRadiusAuthenticationAllowed);
            }
        }

        private bool _isAclAllowed;
        public bool IsAclAllowed
        {
            get { return _isAclAllowed; }
            set
            {
                _isAclAllowed = value;
                NotifyOfPropertyChange(() => IsAclAllowed);
            }
        }

        private bool _isFeatureAllowed;
        public bool IsFeatureAllowed
        {
            get { return _isFeatureAllowed; }
            internal set
            {
                _isFeatureAllowed = value;
                NotifyOfPropertyChange(() => IsFeatureAllowed);
            }
        }


        public RadiusAuthentication()
        {
            AclItems = new List<IAclTableItem>();
            WhiteListItems = new List<IWhiteListTableItem>();
        }

        public bool IsTelnetProtocolEnabled { get; set; }

        /// <summary>
        /// Copies the flags and credentials, then fills fresh lists with clones of every server,
        /// ACL row and white-list row. The internal and private setters can be assigned in this
        /// initializer because the code runs inside the class.
        /// </summary>
        public new IRadiusAuthentication Clone()
        {
            var retVal = new RadiusAuthentication
            {
                IsRadiusAuthenticationAllowed = IsRadiusAuthenticationAllowed,
                IsTelnetProtocolEnabled = IsTelnetProtocolEnabled,
                IsAclAllowed = IsAclAllowed,
                IsFeatureAllowed = IsFeatureAllowed,
                UserName = UserName,
                Password = Password,
                Servers = new List<IRadiusServer>(),
                AclItems = new List<IAclTableItem>(),
                WhiteListItems = new List<IWhiteListTableItem>()
            };
            Servers.ForEach(a => retVal.Servers.Add(a.Clone()));
            AclItems.ForEach(a => retVal.AclItems.Add(a.Clone()));
            WhiteListItems.ForEach(a => retVal.WhiteListItems.Add(a.Clone()));
            return retVal;
        }
    }

    public abstract class RadiusAuthenticationTableItem : LogoFX.Data.Model, IRadiusAuthenticationTableItem
    {
        public int Index { get; set; }
        public string IpAddress { get; set; } 
        public string SubnetMask { get; set; }

        public abstract bool CanUserDeleteAll { get; }

        public virtual string MibForIpAddress { get; protected set; }
        public virtual string MibForSubnet { get; protected set; }

        public RadiusAuthenticationTableItem(int index)
        {
            Index = index;
            IpAddress = "0.0.0.0";
            SubnetMask = "0.0.0.0";
        }
        public bool IsEmpty
        {
            get { return IpAddress.Equals("0.0.0.0") && SubnetMask.Equals("0.0.0.0"); ; }
        }

        /// <summary>
        /// Sets both fields before notifying, so a listener that reads both fields sees the new IP
        /// together with the new mask. The notifications are raised here because the
        /// auto-properties raise none; assigning IpAddress or SubnetMask directly changes the value
        /// silently.
        /// </summary>
        public void UpdateData(string ip, string subnet)
        {
            IpAddress = ip;
            SubnetMask = subnet;

            NotifyOfPropertyChange(() => IpAddress);
            NotifyOfPropertyChange(() => SubnetMask);
        }

        public void Clear()
        {
            // Resets the row to the empty state through UpdateData, so the change is notified.
            UpdateData("0.0.0.0", "0.0.0.0");
        }
    }

    /// <summary>
    /// ACL row: it maps to the access-control-list MIB names and reports that a user may not delete
    /// all rows.
    /// </summary>
    public class AclTableItem : RadiusAuthenticationTableItem , IAclTableItem
    {
        public override bool CanUserDeleteAll
        {
            get { return false; }
        }

        public override string MibForIpAddress
        {
            get { return MibAttributes.AccessControlListIpAddr; }
        }
        public override string MibForSubnet
        {
            get { return MibAttributes.AccessControlListSubnetMask; }
        }

        public AclTableItem(int index) : base(index)
        {

        }

        public IAclTableItem Clone()
        {
            return new AclTableItem(Index) { IpAddress = IpAddress, SubnetMask = SubnetMask };
        }
    }

    /// <summary>
    /// White-list row: it maps to the user-authentication bypass MIB names and, unlike
    /// AclTableItem, lets a user delete all rows.
    /// </summary>
    public class WhiteListTableItem : RadiusAuthenticationTableItem , IWhiteListTableItem
    {
        public override bool CanUserDeleteAll
        {
            get { return true; }
        }

        public override string MibForIpAddress
        {
            get { return MibAttributes.UserAuthenticationBypassIp; }
        }

        public override string MibForSubnet
        {
            get { return MibAttributes.UserAuthenticationBypassNetMask; }
        }

        public WhiteListTableItem(int index) : base(index)
        {

        }

        public IWhiteListTableItem Clone()
        {
            return new WhiteListTableItem(Index) { IpAddress = IpAddress, SubnetMask = SubnetMask };

        }
    }


    /// <summary>
    /// Common state for every RADIUS server kind: address, ports, secret, and retry and timeout
    /// values, plus the MIB attribute name that the subclass constructors assign for each value.
    /// Only Index, Ip, Port, AccountingPort, Retries and Timeout are DataMembers; Secret, the flags
    /// and all MIB names are not serialized.
    /// </summary>
    [DataContract]
    [KnownType(typeof(RadiusServer))]
    public abstract class RadiusServerBase : LogoFX.Data.Model, IRadiusServer
    {
        protected RadiusServerConnectivityStatus _radiusServerConnectivity;

        [DataMember]
        public int Index { get; set; }
        public bool IsAuthentication { get; set; }
        public bool IsAccounting { get; set; }

        [DataMember]
        public string Ip { get; set; }
        [DataMember]
        public int Port { get; set; }
        [DataMember]
        public int AccountingPort { get; set; }
        public string Secret { get; set; }

        [DataMember]
        public int Retries { get; set; }
        [DataMember]
        public int Timeout { get; set; }

        public string SecretMib { get; protected set; }
        public string ConnectivityMib { get; protected set; }
        public string IpAddrerssMib { get; protected set; }
        public string PortMib { get; protected set; }
        public string AccountingPortMib { get; protected set; }
        public string NumberOfRetriesMib { get; protected set; }
        public string ServerTimeoutMib { get; protected set; }
        public bool IsPortConfigEnabled { get; protected set; }
        
        /// <summary>
        /// This is the only property here whose setter raises a change notification; after
        /// assigning the auto-properties, callers use NotifyOnChange.
        /// </summary>
        public RadiusServerConnectivityStatus RadiusServerConnectivity
        {
            get { return _radiusServerConnectivity; }
            set { _radiusServerConnectivity = value;
                NotifyOfPropertyChange(() => RadiusServerConnectivity);
            }
        }

        /// <summary>
        /// A second set of MIB names, null unless a constructor fills it. RadiusServer and
        /// RadiusAccountingServer set them to the user-authentication names only when
        /// RadiusAuthenticationSupported is true, and RadiusAuthenticationServer always sets them
        /// to the RadiusServer names.
        /// </summary>
        public string ConnectivityMibDuplicate { get; set; }
        public string SecretMibDuplicate { get; set; }
        public string ServerTimeoutMibDuplicate { get; set; }
        public string NumberOfRetriesMibDuplicate { get; set; }
        public string PortMibDuplicate { get; set; }
        public string IpAddrerssMibDuplicate { get; set; }

        /// <summary>
        /// The base returns an empty string; each concrete subclass overrides it with a label from
        /// GlobalResource.
        /// </summary>
        public virtual string ServerTypeToDisplay { get { return string.Empty; } }

        protected RadiusServerBase()
        {
            // Every server starts with Unknown connectivity; the subclass constructor body runs
            // after this line.
            RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown;
        }
        public RadiusServerType ServerType { get; protected set; }

        /// <summary>
        /// Delegates to the base model's NotifyOfPropertiesChange, which gives callers a way to
        /// refresh listeners after setting the auto-properties, since those raise nothing
        /// themselves.
        /// </summary>
        public void NotifyOnChange()
        {
            this.NotifyOfPropertiesChange();       
        }
        public abstract IRadiusServer Clone();
    }

    /// <summary>
    /// Authorization server whose values map to the RadiusServer MIB names. Its ServerType is
    /// Authentication whatever isAuthentication says.
    /// </summary>
    [DataContract(Name = "RadiusServer", Namespace = "")]
    [KnownType(typeof(RadiusServerBase))]
    [KnownType(typeof(RadiusAuthenticationDotxServer))]
    [KnownType(typeof(RadiusAccountingServer))]
    public class RadiusServer : RadiusServerBase
    {
        /// <summary>
        /// isAuthentication only sets the IsAuthentication flag. With RadiusAuthenticationSupported
        /// true, the Duplicate names point at the user-authentication server attributes; with the
        /// default false they stay null.
        /// </summary>
        public RadiusServer(bool isAuthentication, bool RadiusAuthenticationSupported = false)
        {
            IsAuthentication = isAuthentication;
            IpAddrerssMib = MibAttributes.RadiusServerIp;
            PortMib = MibAttributes.RadiusServerPort;
            AccountingPortMib = MibAttributes.RadiusServerAccountingPort;
            SecretMib = MibAttributes.RadiusServerSecret;
            ConnectivityMib = MibAttributes.RadiusServerConnectivity;
            NumberOfRetriesMib = MibAttributes.RadiusServerNumberOfRetries;
            ServerTimeoutMib = MibAttributes.RadiusServerTimeout;

            if (RadiusAuthenticationSupported)
            {
                ConnectivityMibDuplicate = MibAttributes.UserAuthenticationRadiusServerConnectivity;
                SecretMibDuplicate = MibAttributes.UserAuthenticationRadiusServerSecret;
                IpAddrerssMibDuplicate = MibAttributes.UserAuthenticationRadiusServerIpAddr;
                PortMibDuplicate = MibAttributes.UserAuthenticationRadiusServerPort;
                NumberOfRetriesMibDuplicate = MibAttributes.UserAuthenticationRadiusServerNumOfRetries;
                ServerTimeoutMibDuplicate = MibAttributes.UserAuthenticationRadiusServerTimeout;
            }

            IsPortConfigEnabled = true;
            ServerType = RadiusServerType.Authentication;
        }
        /// <summary>
        /// Configured values and ServerType are copied, but connectivity is reset to Unknown
        /// instead of being copied from the source.
        /// </summary>
        public override IRadiusServer Clone()
        {
            return new RadiusServer(IsAuthentication) { 
                                            Index = Index, 
                                            Ip = Ip, 
                                            Port = Port, 
                                            AccountingPort = AccountingPort, 
                                            Retries = Retries, 
                                            Timeout = Timeout,
                                            RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown,
                                            ServerType = ServerType};
        }

        public override string ServerTypeToDisplay
        {
            get
            {
                return GlobalResource.RadiusAuthorization;
            }
        }
    }

    /// <summary>
    /// Accounting server: IsAccounting is always true, its values map to the RadiusAccountingServer
    /// MIB names, and its ServerType is Accounting. AccountingPortMib is not assigned, so it stays
    /// null.
    /// </summary>
    [DataContract(Name = "Radius Accounting Server", Namespace = "")]
    public class RadiusAccountingServer : RadiusServerBase
    {
        public RadiusAccountingServer(bool isAuthentication, bool RadiusAuthenticationSupported = false)
        {
            IsAccounting = true;
            IsAuthentication = isAuthentication;
            IpAddrerssMib = MibAttributes.RadiusAccountingServerIpAddr;
            PortMib = MibAttributes.RadiusAccountingServerPort;
            SecretMib = MibAttributes.RadiusAccountingServerSecret;
            ConnectivityMib = MibAttributes.RadiusAccountingServerConnectivity;
            NumberOfRetriesMib = MibAttributes.RadiusAccountingServerNumberOfRetries;
            ServerTimeoutMib = MibAttributes.RadiusAccountingServerTimeout;

            if (RadiusAuthenticationSupported)
            {
                ConnectivityMibDuplicate = MibAttributes.UserAuthenticationRadiusServerConnectivity;
                SecretMibDuplicate = MibAttributes.UserAuthenticationRadiusServerSecret;
                IpAddrerssMibDuplicate = MibAttributes.UserAuthenticationRadiusServerIpAddr;
                PortMibDuplicate = MibAttributes.UserAuthenticationRadiusServerPort;
                NumberOfRetriesMibDuplicate = MibAttributes.UserAuthenticationRadiusServerNumOfRetries;
                ServerTimeoutMibDuplicate = MibAttributes.UserAuthenticationRadiusServerTimeout;
            }

            IsPortConfigEnabled = true;
            ServerType = RadiusServerType.Accounting;
        }

        /// <summary>
        /// Follows the same copy rule as RadiusServer.Clone: configured values and ServerType are
        /// carried over, and connectivity starts again at Unknown.
        /// </summary>
        public override IRadiusServer Clone()
        {
            return new RadiusAccountingServer(IsAuthentication)
                                            {
                                                Index = Index,
                                                Ip = Ip,
                                                Port = Port,
                                                AccountingPort = AccountingPort,
                                                Retries = Retries,
                                                Timeout = Timeout,
                                                RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown,
                                                ServerType = ServerType
                                            };
        }

        public override string ServerTypeToDisplay
        {
            get
            {
                return GlobalResource.RadiusAccounting;
            }
        }
    }

    /// <summary>
    /// Maps to the HbsServicedotX accounting MIB names. It assigns no retry, timeout or
    /// accounting-port MIB name, so those stay null, and it sets neither IsAuthentication nor
    /// IsAccounting.
    /// </summary>
    [DataContract(Name = "Radius Accounting Dotx Server", Namespace = "")]
    public class RadiusAccountingServerDotx : RadiusServerBase
    {
        public RadiusAccountingServerDotx()
        {
            IpAddrerssMib = MibAttributes.HbsServicedotXRadiusAccountingServerIpAddr;
            PortMib = MibAttributes.HbsServicedotXRadiusAccountingServerPort;
            SecretMib = MibAttributes.HbsServicedotXRadiusAccountingServerSecret;
            ConnectivityMib = MibAttributes.HbsServicedotXRadiusAccountingServerConnectivity;
            IsPortConfigEnabled = true;
            ServerType = RadiusServerType.Dot_x_Accounting;
        }

        public override IRadiusServer Clone()
        {
            return new RadiusAccountingServerDotx()
            {
                Index = Index,
                Ip = Ip,
                Port = Port,
                AccountingPort = AccountingPort,
                Retries = Retries,
                Timeout = Timeout,
                RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown,
                ServerType = ServerType
            };
        }

        public override string ServerTypeToDisplay
        {
            get
            {
                return GlobalResource.Radius8021xAccounting;
            }
        }
    }

    /// <summary>
    /// The authentication counterpart of RadiusAccountingServerDotx: it does set an accounting-port
    /// MIB name but, like that class, no retry or timeout names.
    /// </summary>
    [DataContract(Name = "Radius Authentication Dotx Server", Namespace = "")]
    public class RadiusAuthenticationDotxServer : RadiusServerBase
    {
        public RadiusAuthenticationDotxServer()
        {
            IpAddrerssMib = MibAttributes.HbsServicedotXRadiusServerIPAddr;
            PortMib = MibAttributes.HbsServicedotXRadiusServerPort;
            AccountingPortMib = MibAttributes.HbsServicedotXRadiusServerAccountingPort;
            SecretMib = MibAttributes.HbsServicedotXRadiusServerSecret;
            ConnectivityMib = MibAttributes.HbsServicedotXRadiusServerConnectivity;
            IsPortConfigEnabled = true;
            ServerType = RadiusServerType.Dot_x_Authentication;
        }

        public override IRadiusServer Clone()
        {
            return new RadiusAuthenticationDotxServer()
            {
                Index = Index,
                Ip = Ip,
                Port = Port,
                AccountingPort = AccountingPort,
                Retries = Retries,
                Timeout = Timeout,
                RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown,
                ServerType = ServerType
            };
        }

        public override string ServerTypeToDisplay
        {
            get
            {
                return GlobalResource.Radius8021x;
            }
        }
    }

    /// <summary>
    /// User-authentication server: its primary MIB names are the UserAuthentication attributes, and
    /// its Duplicate names are always the RadiusServer attributes. That is the reverse of a
    /// RadiusServer built with RadiusAuthenticationSupported. IsAuthentication is fixed to true.
    /// </summary>
    public class RadiusAuthenticationServer : RadiusServerBase
    {
        public RadiusAuthenticationServer()
        {
            ConnectivityMib = MibAttributes.UserAuthenticationRadiusServerConnectivity;
            SecretMib = MibAttributes.UserAuthenticationRadiusServerSecret;
            IpAddrerssMib = MibAttributes.UserAuthenticationRadiusServerIpAddr;
            PortMib = MibAttributes.UserAuthenticationRadiusServerPort;
            NumberOfRetriesMib = MibAttributes.UserAuthenticationRadiusServerNumOfRetries;
            ServerTimeoutMib = MibAttributes.UserAuthenticationRadiusServerTimeout;

            IpAddrerssMibDuplicate = MibAttributes.RadiusServerIp;
            PortMibDuplicate = MibAttributes.RadiusServerPort;
            SecretMibDuplicate = MibAttributes.RadiusServerSecret;
            ConnectivityMibDuplicate = MibAttributes.RadiusServerConnectivity;
            NumberOfRetriesMibDuplicate = MibAttributes.RadiusServerNumberOfRetries;
            ServerTimeoutMibDuplicate = MibAttributes.RadiusServerTimeout;
            
            IsAuthentication = true;
            IsPortConfigEnabled = true;
            ServerType = RadiusServerType.RadiusAuthenticationForUser;
        }

        public override IRadiusServer Clone()
        {
            // Copies Index, Ip, Port, Retries, Timeout and ServerType; the copy's connectivity
            // restarts at Unknown.
            return new RadiusAuthenticationServer()
            {
                Index = Index,
                Ip = Ip,
                Port = Port,
                Retries = Retries,
                Timeout = Timeout,
                RadiusServerConnectivity = RadiusServerConnectivityStatus.Unknown,
                ServerType = ServerType
            };
        }

        public override string ServerTypeToDisplay
        {
            get
            {
                return GlobalResource.RadiusAuthentication;
            }
        }
    }

}
