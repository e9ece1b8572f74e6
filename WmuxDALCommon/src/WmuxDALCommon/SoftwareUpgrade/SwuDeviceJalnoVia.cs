/*
 * Models a JalnoVia unit in the SNMP-based upgrade flow. UpdateAgentVersionValues stores the
 * sector id and MAC, runs the base and status updates, and queues a capabilities query only for
 * newer agents; UpdatePostAgentVersionValues then reads the CPU type when it is present.
 * UpdateInventoryValues reads the session state and master/slave mode. When the session is
 * established, it queues a remote-IP query that UpdateRemoteIpAddres answers; in either branch the
 * chain ends with InvokeFinishInitForPeriodicLogging.
 */
using System.Linq.Expressions;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// JalnoVia unit model; it follows the remote side when the session is established.
    /// </summary>
    public class SwuDeviceJalnoVia : SwuSnmpBasedDeviceBase, ISwuDeviceJalnoVia
    {
        /// <summary>
        /// Agents below this version get no capabilities query from UpdateAgentVersionValues.
        /// </summary>
        private const int MIN_AGENT_VERSION_CPU_ID_SUPPORTED_2000 = 2055;

        private bool _isAccessable;
        /// <summary>
        /// Can be accessed and replaced JUST BY DB INSTANCE.
        /// </summary>
        public override bool IsAccessible
        {
            get { return _isAccessable; }
            protected set
            {
                _isAccessable = value;
                NotifyOfPropertyChange(() => IsAccessible);
            }
        }

        public eLinkStatus LinkState { get; set; }
        public MasterSlaveMode MatsterSlaveMode { get; set; }
        public string RemoteIpAddress { get; set; }

        /// <summary>
        /// Passes the fixed user name "admin" and reuses the community string as the SNMP password.
        /// </summary>
        public SwuDeviceJalnoVia(IBLService snmpService, string ipAddress, string community, string sessionId, eCommunityType communityType)
            : base(snmpService, ipAddress, community, "admin", community, sessionId, communityType)
        {
            m_productObj = new ProductData2K();
            m_projectType = eProjectType.JalnoVia;
            _mibDeviceType = MibDeviceTypes.JalnoViaSwu;
        }

        protected override void UpdateAgentVersionValues()
        {
            string strVal;
            if (TryExtractStringVal(Results, MibAttributes.SectorId + "0", out strVal))
            {
                ServiceSetId = strVal;
            }

            //Update Mac in format AA:A2:B3:64:CF:DA (same as saved in WMUX DataBase)
            if (TryExtractStringVal(Results,  MibAttributes.MacAddress + "1", out strVal))
            {
                MacAddress = strVal;
            }
            base.UpdateAgentVersionValues();

            UpdateStatusAccordingAgentVersion();

            if (AgentVersion >= MIN_AGENT_VERSION_CPU_ID_SUPPORTED_2000)
            {
                _queriesHelper.FillQuery(_queries, eQueryStages.SwuCapabilities, _mibDeviceType, 0);
                InsertQueryToQueue(eQueryStages.SwuCapabilities, "0", eBusinessLogicTypes.SwuPrimaryNmsMode);
            }
        }

        protected override void UpdateInventoryValues()
        {
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.SessionState2k + "0", out intVal))
            {
                LinkState = (eLinkStatus)intVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MasterSlave2k + "0", out intVal))
            {
                MatsterSlaveMode = (MasterSlaveMode)intVal;
            }

            base.UpdateInventoryValues();
            // The link state tested here is the value just read, or the previous one if the
            // session state was missing from Results.
            if (LinkState == eLinkStatus.Established)
            {
                _queriesHelper.FillQuery(_queries, eQueryStages.SwuRemoteIp, _mibDeviceType, 0);
                // The periodic-logging finish is not signalled in this branch;
                // UpdateRemoteIpAddres signals it once the remote IP answer is processed.
                InsertQueryToQueue(eQueryStages.SwuRemoteIp, "-remote", eBusinessLogicTypes.SwuReceiveHardwareManufacturingList);
            }
            else
            {
                InvokeFinishInitForPeriodicLogging();
            }
        }

        protected override void UpdatePostAgentVersionValues()
        {
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.OduCpuType + "0", out intVal))
            {
                CpuType = (eCPUId)intVal;
            }
        }

        /// <summary>
        /// The remote IP is read with suffix "0"; the finish signal is sent whether or not a value
        /// was found.
        /// </summary>
        protected override void UpdateRemoteIpAddres()
        {
            string strVal;
            if (TryExtractStringVal(Results, MibAttributes.IpAddress + "0", out strVal))
            {
                RemoteIpAddress = strVal;
            }
            InvokeFinishInitForPeriodicLogging();
        }

        /// <summary>
        /// Only the start-image stage is registered, with a support mask of 0.
        /// </summary>
        protected override void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuStartImage, _mibDeviceType, 0);
        }
    }
}
