/*
 * Models a CPE unit in the software-upgrade flow over SNMP. It copies values from the shared
 * Results collection into device properties and decides which attributes the later query stages
 * request. UpdateAgentVersionValues stores identity values, runs the base update, and refreshes
 * the support and status state. It then builds the SwuCapabilities query, with Supported flags
 * gated by agent version and band indices sized from the reported combo band count, and queues it.
 * UpdatePostAgentVersionValues reads the attributes that query requests, walking the band indices
 * set earlier, so the two methods share the _queries entries and must run in that order.
 */
using System.Collections.Generic;
using System.Linq.Expressions;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceCpe : SwuSnmpBasedDeviceBase, ISwuDeviceCpe
    {
        /// <summary>
        /// Agent version from which the mobility type attribute is requested in the capabilities
        /// query; for older agents MobilityType keeps its default value.
        /// </summary>
        private const int MIN_AGENT_VERSION_MOBILITY_TYPE = 3035;
        /// <summary>
        /// Backing field for IsAccessible.
        /// </summary>
        private bool _isAccessable;

        /// <summary>
        /// Can be accessed and replaced JUST BY DB INSTANCE.
        /// </summary>
        public override bool IsAccessible
        {
            get { return _isAccessable; }
            // Every set raises a change notification for IsAccessible, even when the value is
            // unchanged.
            protected set
            {
                _isAccessable = value;
                NotifyOfPropertyChange(() => IsAccessible);
            }
        }
        /// <summary>
        /// Assigned only in UpdatePostAgentVersionValues when the device returns the mobility type;
        /// CheckResidential reads it.
        /// </summary>
        public MobilityTypes MobilityType { get; private set; }
        /// <summary>
        /// Gets data valid for VxWorks packages
        /// </summary>
        public IVxWorksRestorable DeviceDataForRestore { get; private set; }
        /// <summary>
        /// Starts as Off from the constructor and changes only when the device reports
        /// OduSupportExtendedImage.
        /// </summary>
        public ExtendedImageSupportModes ExtendedImageMode { get; protected set; }
        /// <summary>
        /// Filled from CpeLinkStateDirect in UpdateAgentVersionValues and read only by
        /// CheckResidential.
        /// </summary>
        private eCpeStates _linkState;
        public int HsuId { get; private set; }

        public override bool IsDuoDevice
        {
            get { return CpuType == eCPUId.Cpu000FF; }
        }

        /// <summary>
        /// Sets master state, point-to-point connect mode and the CpeSwu MIB type as starting
        /// values; the device's own DeviceTypeState and ActualConnectMode answers replace them
        /// later. sessionId defaults to "0".
        /// </summary>
        public SwuDeviceCpe(IBLService snmpService, string ipAddress, string community, string snmpUserName,
            string snmpPassword, string sessionId = "0", eCommunityType communityType = eCommunityType.ComDefault)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            m_productObj = new ProductDataCpe();
            m_projectType = eProjectType.Hsu;
            DeviceTypeState = DeviceTypeState.MASTER;
            _mibDeviceType = MibDeviceTypes.CpeSwu;
            ActualConnectMode = ActualConnectMode.Ptp;
            m_support = new SupportCpeSwu();
            DeviceDataForRestore = new VxWorksRestoreDataSwu(this); // initial data of reserve
            ExtendedImageMode = ExtendedImageSupportModes.Off;
        }

        /// <summary>
        /// Only the bands-validation and one-time-password interrupts map to a stored object; every
        /// other interrupt type yields null.
        /// </summary>
        protected override object GetResponseDataObject(eMPBLInterrupts dataType)
        {
            object retObj = null;
            switch (dataType)
            {
                case eMPBLInterrupts.MPBLIBandsValidation: // Security Dialog DFS Validation
                    retObj = m_bandsValidation;
                    break;
                case eMPBLInterrupts.OtPassword:
                    retObj = _otPassword;
                    break;
            }
            return retObj;
        }

        /// <summary>
        /// Registers five upgrade stages with a support mask of 0; the capabilities stage is filled
        /// later in UpdateAgentVersionValues because it needs m_support.SupportedMask.
        /// </summary>
        protected override void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuStartImage, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuActivateImage, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuSetImage, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuFeatureInstall, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuFeatureReset, _mibDeviceType, 0);
        }

        protected override void UpdateAgentVersionValues()
        {
            GlobalMethods.Log("Cpe with ip: " + IpAddress + " update agent version values");

            int intVal;
            string strVal;
            //Update Mac in format AA:A2:B3:64:CF:DA (same as saved in WMUX DataBase)
            if (TryExtractStringVal(Results, MibAttributes.MacAddress + "1", out strVal))
            {
                MacAddress = strVal;
            }
            // Apart from the MAC, which uses instance suffix "1", each scalar is looked up with
            // suffix "0"; a missing key leaves the property at its previous value.
            if (TryExtractStringVal(Results, MibAttributes.SectorId + "0", out strVal))
            {
                ServiceSetId = strVal;
            }
            if (TryExtractStringVal(Results, MibAttributes.HwRevision + "0", out strVal))
            {
                HwVersion = strVal;
            }
            if (TryExtractStringVal(Results, MibAttributes.ProductId + "0", out strVal))
            {
                ProductId = strVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.HsuIdInHsu + "0", out intVal))
            {
                HsuId = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.CpeLinkStateDirect + "0", out intVal))
            {
                _linkState = (eCpeStates)intVal;
            }
            //Update extra attribute: serial number
            if (TryExtractStringVal(Results, MibAttributes.SerialNumber + "0", out strVal))
            {
                SerialNumber = strVal;
            }

            // UpdateSupportedFeaturesObj must run before the FillQuery call below, which passes
            // m_support.SupportedMask.
            base.UpdateAgentVersionValues();
            UpdateSupportedFeaturesObj(); //support object must be updated before status update
            UpdateStatusAccordingAgentVersion();

            // After the capabilities query is filled, its Supported flags are overwritten one by
            // one by agent version. For example, an agent at AV_4_2 but below AV_4_2_20 gets SSH
            // and both sync flags on and RadioRevision off.
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuCapabilities, _mibDeviceType, m_support.SupportedMask);
            _queries[eQueryStages.SwuCapabilities][MibAttributes.DeviceTypeState].Supported = AgentVersion >= MIN_AGENT_VERSION_PTP;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.AggregateCapacity].Supported = AgentVersion >= AV_3_4;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.Aes256Supported].Supported = AgentVersion >= AV_3_4_80;

            _queries[eQueryStages.SwuCapabilities][MibAttributes.MobilTypeInCpe].Supported = AgentVersion >= MIN_AGENT_VERSION_MOBILITY_TYPE;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.SshProtocol].Supported = AgentVersion >= AV_4_2;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.SrvSync1588TCSupport].Supported = AgentVersion >= AV_4_2;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.SrvSyncESupport].Supported = AgentVersion >= AV_4_2;
            _queries[eQueryStages.SwuCapabilities][MibAttributes.RadioRevision].Supported = AgentVersion >= AV_4_2_20;
            // SecurityMode is the only attribute checked with ContainsKey first. For exactly
            // AV_4_5_20 its flag is left as FillQuery set it, and UpdatePostAgentVersionValues
            // falls back to SecurityMode 1 for that version.
            if (AgentVersion != AV_4_5_20)
            {
                if (_queries[eQueryStages.SwuCapabilities].ContainsKey(MibAttributes.SecurityMode))
                {
                    _queries[eQueryStages.SwuCapabilities][MibAttributes.SecurityMode].Supported = AgentVersion >= AV_4_9_15;
                }
            }


            //support combo bands
            if (TryExtractIntVal(Results, MibAttributes.ComboBandNumber + "0", out intVal))
            {
                // Builds the instance suffixes "0" to n-1 for the band id and admin state
                // attributes, so each band's id and state are requested under the same index; a
                // count of 3 gives "0", "1" and "2". If no count is returned, the indices stay as
                // they were.
                var indices = new List<string>(intVal);

                for (int i = 0; i < intVal; i++)
                {
                    indices.Add(i.ToString());
                }
                _queries[eQueryStages.SwuCapabilities][MibAttributes.ComboBandId].Indices = indices;
                _queries[eQueryStages.SwuCapabilities][MibAttributes.ComboBandAdminState].Indices = indices;
            }

            // Queued under this device's SessionId with the primary-NMS business logic type.
            InsertQueryToQueue(eQueryStages.SwuCapabilities, SessionId, eBusinessLogicTypes.SwuPrimaryNmsMode);
        }

        protected override void UpdatePostAgentVersionValues()
        {
            int intVal;
            string strVal;
            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out strVal))
            {
                SysObjectId = strVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MobilTypeInCpe + "0", out intVal))
            {
                MobilityType = (MobilityTypes)intVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.DeviceTypeState + "0", out intVal))
            {
                DeviceTypeState = (DeviceTypeState)intVal;
            }
            if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out strVal))
            {
                CurrentBandId = strVal;
            }
            if (TryExtractStringVal(Results, MibAttributes.AggregateCapacity + "0", out strVal))
            {
                AggregateCapacity = strVal;
            }

            // organize list of bands in device
            var sbBandsList = new System.Text.StringBuilder();
            // The loop bound is the ComboBandId index count assigned in UpdateAgentVersionValues,
            // so the keys ComboBandId+i match the instances that were requested.
            int numberInList = _queries[eQueryStages.SwuCapabilities][MibAttributes.ComboBandId].Indices.Count;
            for (int i = 0; i < numberInList; i++)
            {
                // A band is listed only when both its id and its admin state are present and the
                // state is On. Bands "A" On, "B" Off and "C" On produce "A,C," with a trailing
                // comma.
                if (TryExtractStringVal(Results, MibAttributes.ComboBandId + i, out strVal) &&
                    TryExtractIntVal(Results, MibAttributes.ComboBandAdminState + i, out intVal))
                {
                    if ((ComboBandState)intVal == ComboBandState.On)
                    {
                        sbBandsList.Append(strVal + ",");
                    }
                }
            }
            // When no band is enabled, DeviceBandIds keeps its previous value instead of being
            // cleared.
            if (sbBandsList.Length > 0) DeviceBandIds = sbBandsList.ToString();


            if (TryExtractIntVal(Results, MibAttributes.SshProtocol + "0", out intVal))
            {
                SshProtocol = (SshProtocol)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCSupport + "0", out intVal))
            {
                // Stored as the string "True" or "False", from comparing the raw value with
                // CheckboxStatus.ON; SynceSupported below follows the same rule.
                TcSupported = (intVal == (int)CheckboxStatus.ON).ToString();
            }

            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESupport + "0", out intVal))
            {
                SynceSupported = (intVal == (int)CheckboxStatus.ON).ToString();
            }

            if (TryExtractStringVal(Results, MibAttributes.RadioRevision + "0", out strVal))
            {
                RadioRevision = strVal;
            }

            // Security mode
            if (TryExtractIntVal(Results, MibAttributes.SecurityMode + "0", out intVal))
            {
                SecurityMode = intVal;
            }
            else
            {
                // For other versions without a returned value, SecurityMode keeps its previous
                // value.
                if (AgentVersion == AV_4_5_20)
                {
                    SecurityMode = 1;
                }
            }

            // Extended image support
            if (TryExtractIntVal(Results, MibAttributes.OduSupportExtendedImage + "0", out intVal))
            {
                this.ExtendedImageMode = (ExtendedImageSupportModes)intVal;
            }
        }

        /// <summary>
        /// The base inventory update runs first, then the device's connect mode replaces the
        /// constructor default, and the periodic-logging finish is signalled last.
        /// </summary>
        protected override void UpdateInventoryValues()
        {
            base.UpdateInventoryValues();
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.ActualConnectMode + "0", out intVal))
            {
                ActualConnectMode = (ActualConnectMode)intVal;
            }
            InvokeFinishInitForPeriodicLogging();
        }

        /// <summary>
        /// Toggles only between Other and Incompatible, and leaves other statuses alone. For a
        /// device of project type Hsu with status Other, a call with Gss sets Incompatible; a later
        /// call with Hsu or Others sets it back to Other.
        /// </summary>
        public override void UpdateStatus(eProjectType projectType)
        {
            if ((ProjectType == projectType)
                || (projectType == eProjectType.Others))
            {
                if (Status == SwuStatus.Incompatible)
                {
                    Status = SwuStatus.Other;
                }
            }
            else if (Status == SwuStatus.Other)
                Status = SwuStatus.Incompatible;
        }

        /// <summary>
        /// Queued under session "0" rather than SessionId. ActualConnectMode is requested only when
        /// AgentVersion is at least MIN_AGENT_VERSION_PTP, and UpdateInventoryValues reads it only
        /// when it is present.
        /// </summary>
        public void GetProductAttributes()
        {
            _queriesHelper.FillQuery(_queries, eQueryStages.SwuProductAttributes, _mibDeviceType, 0);
            _queries[eQueryStages.SwuProductAttributes][MibAttributes.ActualConnectMode].Supported = (AgentVersion >= MIN_AGENT_VERSION_PTP);
            InsertQueryToQueue(eQueryStages.SwuProductAttributes, "0", eBusinessLogicTypes.SwuReceiveHardwareManufacturingList);
        }

        /// <summary>
        /// True only when the last read link state is Up and GlobalMethods classifies the mobility
        /// type as residential.
        /// </summary>
        public bool CheckResidential()
        {
            if ((_linkState == eCpeStates.Up) && GlobalMethods.IsResidentialHsu(MobilityType))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Besides answering, it ORs the HsuUlc flag into _mibDeviceType, so queries filled
        /// afterwards use the combined type; repeated calls leave the flag set. It depends on
        /// SysObjectId, which UpdatePostAgentVersionValues assigns.
        /// </summary>
        protected bool IsDeviceTypeUlc()
        {
            if (m_service.GetMyProjectType(this.SysObjectId) == eProjectType.HsuUlc)
            {
                _mibDeviceType |= MibDeviceTypes.HsuUlc;
                return true;
            }
            return false;
        }
        /// <summary>
        /// Shorthand that queues the given stage under this device's SessionId with the
        /// hardware-manufacturing-list business logic type.
        /// </summary>
        public void InsertQueryToQueue(eQueryStages query)
        {
            InsertQueryToQueue(query, SessionId, eBusinessLogicTypes.SwuReceiveHardwareManufacturingList);
        }
    }
}
