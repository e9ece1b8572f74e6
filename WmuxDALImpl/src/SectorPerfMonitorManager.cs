/*
 * Performance-monitor manager for a sector link between a BTS and a second unit, which sends each
 * request to either the constructor device or the BTS depending on the chosen site. Setting
 * MonitorSite switches Device. Device and the constructor device together decide CurrentIndex, the
 * interrupt variants, and whether the local or Remote threshold attribute names are used. The
 * sites offered are picked once, at construction, from the device type and its Ethernet port
 * support.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class SectorPerfMonitorManager : PerfMonitorManagerBase
    {
        #region Fields

        /// <summary>
        /// Assigned only after the base constructor has already run CreateAvailablePmOptions.
        /// </summary>
        private readonly IBts _bts;
        protected readonly bool _connectedDirectly;

        #endregion

        #region Public
        public SectorPerfMonitorManager(IBts bts, IDevice device)
            : base(device)
        {
            _bts = bts;
            // True when the constructor device is itself a BTS.
            _connectedDirectly = device is IBts;
            RawData = new CMajorPerfDataList();
            // Both lists are created here, and base methods later use them without null checks.
            CurrenDatatList = new CMajorPerfDataList();
        }

        public override PerfMonSite MonitorSite
        {
            get { return base.MonitorSite; }
            set
            {
                base.MonitorSite = value;
                // CPE-side sites and RfSystemOut are read from the constructor device and all
                // other sites from the BTS, so changing the site also changes CurrentIndex and the
                // attribute names.
                switch (_monitorSite)
                {
                    case PerfMonSite.EthernetCpeOut:
                    case PerfMonSite.RfCpeIn:
                    case PerfMonSite.EthernetCpeIn:
                    case PerfMonSite.RfSystemOut:
                        Device = _device;
                        break;
                    default:
                        Device = _bts;
                        break;
                }
            }
        }

        public override BLConsts.eMPBLInterrupts ThresholdsInterrupt
        {
            // The LE thresholds variant is used only when the BTS is read through a device that is
            // not a BTS.
            get { return (!ConnectedDirectly && Device is IBts) ? BLConsts.eMPBLInterrupts.GETPERFMONDATA_II_THRSHLD_LE : BLConsts.eMPBLInterrupts.GETPERFMONDATA_II_THRSHLD; }
        }

        public override BLConsts.eMPBLInterrupts PerfMonInterrupt
        {
            get
            {
                // Index 0 keeps the base site mapping; any other index uses the LE variant for the
                // interval.
                if (CurrentIndex == 0) return base.PerfMonInterrupt;
                switch (Interval)
                {
                    case PmInterval.Daily:
                        return BLConsts.eMPBLInterrupts.GETPERFMONDATA_DAILY_LE;
                    case PmInterval.Current:
                        return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_LE;
                    case PmInterval.OverallNow:
                        return BLConsts.eMPBLInterrupts.GETPERFMONDATA_OVERALL_LE;
                    default:
                        return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_LE;
                }
            }
        }

        public override bool ConnectedDirectly
        {
            get { return _connectedDirectly; }
        }

        public override String PerfMonTxThresh
        {
            get
            {
                // Each name here and below picks the Remote attribute only when the manager is not
                // directly connected and Device is the BTS.
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonTxThresh : MibAttributes.PerfMonTxThreshRemote;
            }
        }
        public override String PerfMonRxThresh1
        {
            get
            {
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonRxThresh1 : MibAttributes.PerfMonRxThresh1Remote;
            }
        }

        public override String PerfMonRxThresh2
        {
            get
            {
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonRxThresh2 : MibAttributes.PerfMonRxThresh2Remote;
            }
        }

        public override String PerfMonBBERThresh
        {
            get
            {
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonBBERThresh : MibAttributes.PerfMonBBERThreshRemote;
            }
        }

        public override String PerfMonEthCapacityThreshKbps
        {
            get
            {
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonEthCapacityThreshKbps : MibAttributes.PerfMonEthCapacityThreshKbpsRemote;
            }
        }
        public override String PerfMonHighTrafficThreshKbps
        {
            get
            {
                return ConnectedDirectly || !(Device is IBts) ? MibAttributes.PerfMonHighTrafficThreshKbps : MibAttributes.PerfMonHighTrafficThreshKbpsRemote;
            }
        }

        public override IPmTitleProvider GetTitleProvider()
        {
            return new CPmSectorTitleProvider();
        }

        public override void Init()
        {
            // Set before base.Init so Device is chosen for the first site. Every branch of
            // CreateAvailablePmOptions adds at least one site, so index 0 exists.
            MonitorSite = AvailablePmOptions[0];
            base.Init();
        }

        protected override void CreateAvailablePmOptions()
        {
            // Device still equals the constructor device here, because this runs inside the base
            // constructor.
            AvailablePmOptions = new List<PerfMonSite>();
            // if BTS and have 2 LAN - then we have 10m and 100m ports
            if (Device is IBts && _device.Support.Lan2Supported && _device.Ethernet.NumberOfPorts == 2)
            {
                AvailablePmOptions.Add(PerfMonSite.EthernetNetworkIn2);
                AvailablePmOptions.Add(PerfMonSite.EthernetNetworkOut2);
            }
            // if BTS and have 1 LAN or 2 LANs - we have only 1 100m port
            else if (Device is IBts && _device.Support.Lan2Supported && _device.Ethernet.NumberOfPorts < 2 || Device is IBts && !_device.Support.Lan2Supported)
                AvailablePmOptions.Add(PerfMonSite.EthernetNetworkIn);
            // if CPE and have 2 LANs
            else if (Device is ICpe && _device.Support.Lan2Supported && _device.Ethernet.NumberOfPorts == 2)
            {
                AvailablePmOptions.Add(PerfMonSite.RfCpeIn);
                AvailablePmOptions.Add(PerfMonSite.EthernetCpeIn);
                AvailablePmOptions.Add(PerfMonSite.EthernetCpeOut);
                AvailablePmOptions.Add(PerfMonSite.RfSystemIn);
            }
            // "regular" Sector
            else
            {
                // A BTS with Lan2 support but more than two ports matches neither BTS branch and
                // ends up here, as does any device that is neither a BTS nor a two-port CPE.
                AvailablePmOptions.Add(PerfMonSite.EthernetNetworkIn);
                AvailablePmOptions.Add(PerfMonSite.RfSystemOut);
            }
        }

        protected override int CurrentIndex
        {
            get
            {
                
                // A remote CPE read through the BTS uses its CpeId. CpeId 4 gives index 4, the LE
                // interrupts and threshold writes at 104. A PTP CPE uses 1; every other case uses
                // 0.
                if (Device is IBts && _device is ICpeRemote) return ((ICpe)_device).CpeId;
                if (Device is IBts && _device is ICpePtp) return 1;
                return 0;
            }
        }
        #endregion
    }
}
