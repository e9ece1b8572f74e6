/*
 * Models Ethernet settings for the CPE side: uplink and downlink MIR, the LAN ports connection,
 * PPPoE and DHCP filtering, and link quality detection. It also tracks the sync service state for
 * SyncE and 1588 TC performance. Both states start at Init. UpdateSyncServiceSupport can pin
 * either state to Unsupported, after which UpdateSyncServiceData leaves that state alone, so
 * support must be reported before data for the pin to hold. Passing true never unpins a state;
 * only Clear or ClearSyncServiceData overwrite it, setting both to each enum's zero value.
 */
using System.Linq;

namespace WmuxDALImpl
{
    using System.Runtime.Serialization;
    using WmuxCommonCS;
    using static WmuxCommonCS.GlobalConsts;
    using static WmuxCommonCS.BLConsts;
    using WmuxDALIntefaces;

    [DataContract(Name = "EthernetBtsCpe", Namespace = "")]
    public class EthernetCpe : CEthernet, IEthernetCpe, ISyncServiceCpe
    {
        #region Fields

        private double _mirUpLink;
        private double _mirDownLink;
        private bool _lanPortsConnection;

        private SyncSrvSyncEPerfStates _syncEPerformance;
        private SyncSrv1588TcPerfStates _tcPerformance;

        #endregion

        /// <summary>
        /// The link quality object is created once here and cannot be replaced from outside this
        /// class.
        /// </summary>
        public EthernetCpe()
        {
            SyncEPerformance = SyncSrvSyncEPerfStates.Init;
            TcPerformance = SyncSrv1588TcPerfStates.Init;
            LinkQualityDetection = new LinkQualityDetectionHsu();
        }
        
        #region Implementation of IEthernetCpe

        [DataMember]
        public double MIRUpLink
        {
            get
            {
                return _mirUpLink;
            }
            set
            {
                _mirUpLink = value;
                OnPropertyChanged(() => MIRUpLink);
            }
        }

		[DataMember]
        public double MIRDownLink
        {
            get
            {
                return _mirDownLink;
            }
            set
            {
                _mirDownLink = value;
                OnPropertyChanged(() => MIRDownLink);
            }
        }

		[DataMember]
        public bool LanPortsConnection
        {
            get
            {
                return _lanPortsConnection;
            }
            set
            {
                _lanPortsConnection = value;
                OnPropertyChanged(() => LanPortsConnection);
            }
        }

        [DataMember]
        public PpoeFiltering PppoeFiltering { get; set; }

        [DataMember]
        public DhcpPpoeFiltering DhcpFiltering { get; set; }

        #endregion

        #region Implementation of  IClonable<out IEthernet>

        /// <summary>
        /// Sync states and link quality are not copied, so the copy starts at Init with a fresh
        /// link quality object; each port is cloned into a new list.
        /// </summary>
        public override IEthernet Clone()
        {
			return new EthernetCpe
			{
				GbeOduSupported = this.GbeOduSupported,
				PoeSupported = this.PoeSupported,
				MIRUpLink = this.MIRUpLink,
				MIRDownLink = this.MIRDownLink,
				NumberOfPorts = this.NumberOfPorts,
				Ports = Ports.Select(port => port.Clone()).ToList(),
				WiFiPowerMode = this.WiFiPowerMode,
				LanPortsConnection = this.LanPortsConnection,
				DhcpFiltering = this.DhcpFiltering,
				PppoeFiltering = this.PppoeFiltering
			};
        }    

        #endregion

        #region Implementation of ISyncServiceCpe

		public SyncSrvSyncEPerfStates SyncEPerformance
        {
            get
            {
                return _syncEPerformance;
            }
            private set
            {
                _syncEPerformance = value;
                NotifyOfPropertyChange(() => SyncEPerformance);
            }
        }

		public SyncSrv1588TcPerfStates TcPerformance
        {
            get
            {
                return _tcPerformance;
            }
            private set
            {
                _tcPerformance = value;
                NotifyOfPropertyChange(() => TcPerformance);
            }
        }

        #endregion

        public ILinkQualityDetectionHsu LinkQualityDetection { get; private set; }

        /// <summary>
        /// The raw integers are cast without checking that they name a defined member, so for
        /// example syncEPerf 7 is stored as (SyncSrvSyncEPerfStates)7.
        /// </summary>
        internal void UpdateSyncServiceData(int syncEPerf, int tcPerf)
		{
			if (SyncEPerformance != SyncSrvSyncEPerfStates.Unsupported)
				SyncEPerformance = (SyncSrvSyncEPerfStates)syncEPerf;

			if (TcPerformance != SyncSrv1588TcPerfStates.Unsupported)
				TcPerformance = (SyncSrv1588TcPerfStates)tcPerf;
        }

        /// <summary>
        /// A true argument does nothing, so this method can only move a state to Unsupported.
        /// </summary>
        internal void UpdateSyncServiceSupport(bool syncESupport, bool tcSupport)
        {
            if (!syncESupport)
                SyncEPerformance = SyncSrvSyncEPerfStates.Unsupported;

            if (!tcSupport)
                TcPerformance = SyncSrv1588TcPerfStates.Unsupported;
        }

        /// <summary>
        /// Replaces the base reset without calling it; both setters already raise their
        /// notifications.
        /// </summary>
        internal override void Clear()
        {
            SyncEPerformance = 0;
            TcPerformance = 0;
        }

		/// <summary>
		/// Performs the same reset as Clear, then raises each notification a second time after the
		/// setters' own.
		/// </summary>
		internal void ClearSyncServiceData()
		{
            SyncEPerformance = 0;
            TcPerformance = 0;

            NotifyOfPropertyChange(() => SyncEPerformance);
            NotifyOfPropertyChange(() => TcPerformance);
        }
    }
}
