/*
 * Extends the shared Ethernet model with aging time, broadcast and multicast protection values,
 * sector multicast MIR, flood protection, DHCP relay, and DHCP circuit and remote id sources. Most
 * values are plain auto-properties that raise no change notification; only DhcpRelayState and
 * SyncEPerformance notify. Clone produces a copy with its own list of cloned ports.
 */
using System.Diagnostics.CodeAnalysis;
using System.Linq;

namespace WmuxDALImpl
{
    using System.Runtime.Serialization;
    using WmuxCommonCS;
    using static WmuxCommonCS.GlobalConsts;
    using static WmuxCommonCS.BLConsts;
    using WmuxDALIntefaces;

    [DataContract(Name = "EthernetBts", Namespace = "")]
    [KnownType(typeof(CircuitIdSource))]
    [KnownType(typeof(RemoteIdSource))]
    public class EthernetBts : CEthernet, IEthernetBts
    {
		#region Fields

        private SyncSrvSyncEPerfStates _syncEPerformance;
        private bool _dhcpRelayState;

        #endregion

        /// <summary>
        /// Flood protection starts enabled, while multicast flood protection and the numeric values
        /// keep their type defaults.
        /// </summary>
        public EthernetBts()
        {
            FloodProtectEnabled = eAdminState.Enabled;
        }        

        #region Implementation of IEthernetBts

        [DataMember]
        public int AgingTime { get; set; }

		[DataMember]
        public int BroadcastProtectionValue { get; set; }

		[DataMember]
        public int MulticastProtectionValue { get; set; }

		[DataMember]
        public int SectorMulticastMirValue { get; set; }

		[DataMember]
        public eAdminState FloodProtectEnabled { get; set; }

		[DataMember]
        public eAdminState FloodMulticastProtectEnabled { get; set; }

		/// <summary>
		/// This property has no DataMember, so serialization skips it, although Clone still copies
		/// it.
		/// </summary>
		public bool SectorMulticastMirState { get; set; }

		/// <summary>
		/// This property is neither serialized nor copied by Clone, so a copy starts at the enum
		/// default. Only this assembly can set it.
		/// </summary>
		public SyncSrvSyncEPerfStates SyncEPerformance
        {
            get
            {
                return _syncEPerformance;
            }
            internal set
            {
                _syncEPerformance = value;
                NotifyOfPropertyChange(() => SyncEPerformance);
            }
        }

		[DataMember]
        public bool DhcpRelayState
        {
            get
            {
                return _dhcpRelayState;
            }
            set
            {
                _dhcpRelayState = value;
                NotifyOfPropertyChange(() => DhcpRelayState);
            }
        }

		[DataMember]
        public CircuitIdSource CircuitIdSource { get; set; }

        [DataMember]
        public RemoteIdSource RemoteIdSource { get; set; }

        [DataMember]
        public bool ConcatenateSources { get; set; }

        #endregion

        #region Implementation of IClonable<out IEthernet>

		/// <summary>
		/// Copies the listed settings and clones each port into a new list, so changing a port on
		/// the copy leaves the original's ports alone. Ports must not be null, or Select throws.
		/// </summary>
		[SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        public override IEthernet Clone()
        {
            return new EthernetBts
            {
                GbeOduSupported = this.GbeOduSupported,
                AgingTime = this.AgingTime,
                BroadcastProtectionValue = this.BroadcastProtectionValue,
                MulticastProtectionValue = this.MulticastProtectionValue,
                FloodProtectEnabled = this.FloodProtectEnabled,
                FloodMulticastProtectEnabled = this.FloodMulticastProtectEnabled,
                DhcpRelayState = this.DhcpRelayState,
                WiFiPowerMode = this.WiFiPowerMode,
                CircuitIdSource = this.CircuitIdSource,
                RemoteIdSource = this.RemoteIdSource,
                ConcatenateSources = this.ConcatenateSources,
                SectorMulticastMirValue = this.SectorMulticastMirValue,
                SectorMulticastMirState = this.SectorMulticastMirState,
                Ports = Ports.Select(port => port.Clone()).ToList()
            };
        }

        #endregion
    }
}
