/*
 * Models a device's IP settings as a data contract: the IPv4 address, manager address, gateway,
 * mask and trap destination, plus the IPv6 address, gateway and prefix and the chosen IP stack.
 * Each setter stores its value and then raises a change notification for bound views, even when
 * the value is unchanged. Clone builds an independent instance by copying every value into a new
 * object. The trap host list is copied into a new list, so adding or removing hosts on the copy
 * does not touch the original's list.
 */
namespace WmuxDALImpl
{
	using System.Linq;
	using System.Runtime.Serialization;
	using LogoFX.Data;
	using WmuxCommonCS;
	using static WmuxCommonCS.GlobalConsts;
	using WmuxDALIntefaces;

	/// <summary>
	/// The contract name and empty namespace fix the serialized element names. KnownType lets the
	/// serializer handle the IpStack and TrapHosts types used by members.
	/// </summary>
	[DataContract(Name = "IpParams", Namespace = "")]
	[KnownType(typeof(IpStack))]
	[KnownType(typeof(TrapHosts))]
	public class CIPParams : Model, IIpParams
	{
		#region Fields

		private string m_ip;
		private string m_managerIp;
		private string m_defaultGateway;
		private string m_subnetMask;
		private string m_trapDestination;

		private string _ipv6;
		private string _ipv6DefaultGateway;

		private int _ipv6SubnetPrefix;
		private IpStack _ipStack;

		#endregion

        /// <summary>
        /// The stack defaults to IPv4, while the string fields start null and the prefix starts at
        /// zero.
        /// </summary>
        public CIPParams()
        {
            _ipStack = IpStack.IpV4;
        }

        #region Implementation of IIpParams

		[DataMember]
        public string IPAddress
        {
            get
            {
                return m_ip;
            }
            set
            {
                m_ip = value;
                OnPropertyChanged(() => IPAddress);
            }
        }

		[DataMember]
        public string ManagerIP
        {
            get
            {
                return m_managerIp;
            }
            set
            {
                m_managerIp = value;
                OnPropertyChanged(() => ManagerIP);
            }
        }

		[DataMember]
        public string DefaultGateway
        {
            get
            {
                return m_defaultGateway;
            }
            set
            {
                m_defaultGateway = value;
                OnPropertyChanged(() => DefaultGateway);
            }
        }

		[DataMember]
        public string SubnetMask
        {
            get
            {
                return m_subnetMask;
            }
            set
            {
                m_subnetMask = value;
                OnPropertyChanged(() => SubnetMask);
            }
        }

		[DataMember]
        public string TrapDestination
        {
            get
            {
                return m_trapDestination;
            }
            // Only this assembly can set the trap destination in code, but as a data member the
            // serializer still fills it when reading.
            internal set
            {
                m_trapDestination = value;
                OnPropertyChanged(() => TrapDestination);
            }
        }
		
		#endregion

		[DataMember]
        public IpStack IPStack
        {
            get
            {
                return _ipStack;
            }
            set
            {
                _ipStack = value;
                OnPropertyChanged(() => IPStack);
            }
        }

		[DataMember]
        public string IPv6Address
        {
            get
            {
                return _ipv6;
            }
            set
            {
                _ipv6 = value;
                OnPropertyChanged(() => IPv6Address);
            }
        }

		[DataMember]
        public string IPv6DefaultGateway
        {
            get
            {
                return _ipv6DefaultGateway;
            }
            set
            {
                _ipv6DefaultGateway = value;
                OnPropertyChanged(() => IPv6DefaultGateway);
            }
        }

		[DataMember]
        public int IPv6SubnetPrefix
        {
            get
            {
                return _ipv6SubnetPrefix;
            }
            set
            {
                _ipv6SubnetPrefix = value;
                OnPropertyChanged(() => IPv6SubnetPrefix);
            }
        }

		/// <summary>
		/// This list is not created here, so it is null until assigned, and Clone keeps that null
		/// on the copy.
		/// </summary>
		[DataMember]
		public System.Collections.Generic.List<TrapHosts> TrapHosts { get; internal set; }

        #region Implementation of IClonable<out IIpParams>

        /// <summary>
        /// Values pass through the public setters, so notifications fire during construction,
        /// before any subscriber can be attached.
        /// </summary>
        public IIpParams Clone()
        {
            return new CIPParams
            {
                IPAddress = this.IPAddress,
                ManagerIP = this.ManagerIP,
                DefaultGateway = this.DefaultGateway,
                SubnetMask = this.SubnetMask,
                TrapDestination = this.TrapDestination,
                IPStack = this.IPStack,
                IPv6Address = this.IPv6Address,
                IPv6SubnetPrefix = this.IPv6SubnetPrefix,
                IPv6DefaultGateway = this.IPv6DefaultGateway,
                TrapHosts = this.TrapHosts != null ? this.TrapHosts.ToList() : null
            };
        }

        #endregion
    }
}
