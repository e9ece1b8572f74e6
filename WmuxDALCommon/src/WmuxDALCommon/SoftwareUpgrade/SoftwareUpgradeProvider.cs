/*
 * Discovers devices over SNMP for software upgrade and turns each reply into a device object of
 * the matching kind. Devices enter through AddDevicesForSwu or one of the InitDevicesForSwu
 * overloads. These register a result dictionary in _resultsDictionary under the IP, or under
 * ip_sessionId for link devices reached through a base, and queue a gather-project query. The SNMP
 * service answers through DeviceDataUpdated, which either requests hardware attributes or builds
 * the device, and falls back to a default device on failure. _devicesCounter counts registrations
 * still waiting for a reply and InitDeviceForSwu decrements it. WaitForAllDevicesFinishInit clears
 * IsLoadingDevices when the counter is zero and no SNMP-based device is uninitialised, or, in
 * indirect modes, right after a base has queued its link devices. RADIUS-protected devices get an
 * internal-user pre-connect and a scheduled credential retry, and a separate path builds devices
 * for periodic logging without discovery.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// Works on DevicesForSwu, BasesList, _queries, _resultsDictionary and _devicesCounter; changes
    /// to the registrations in _resultsDictionary happen under _resultLockObject, and counter
    /// decrements in InitDeviceForSwu happen under _lockObject.
    /// </summary>
    public class SoftwareUpgradeProvider : SoftwareUpgradeProviderBase
    {
        /// <summary>
        /// Resolved from the IoC container at construction. Its SwuSnmpVersion picks the SNMP
        /// version when a caller passes NoStatus. If the settings object is also an
        /// IRuntimeSettings, it picks the version for every device that AddDevicesForSwu registers.
        /// </summary>
        private ISwuSettings _swuSettings;
        /// <summary>
        /// Fills _queries with the variable sets for the gather-project and hardware-attribute
        /// stages; both InitDevicesForSwu overloads clear _queries and refill it.
        /// </summary>
        protected QueriesHelper _queriesHelper;
        /// <summary>
        /// Passed to every FillQuery call here; the constructor fixes it to Detector.
        /// </summary>
        protected MibDeviceTypes _mibDeviceType;

        /// <summary>
        /// One device's address and credentials. AddToShduleNewDevice boxes it into
        /// SchedulerData.Data and UpdateRadiusCredentialForBase unboxes it when the scheduler
        /// fires.
        /// </summary>
        public struct DeviceParameters
        {
            public string _ipAddress;
            public string _community;
            public string _snmpUserName;
            public string _snmpPassword;
            public GlobalConsts.SnmpMode _snmpMode;
            public GlobalConsts.AuthenticationMode _authMode;
            public GlobalConsts.SnmpV3PrivacyMode _privMode;
        }

        private List<IKpiData> _kpiData;

        public bool IsCommunityRequired { get; set; }

        private List<RecoveryDataItem> _recoveryDataItems;
        /// <summary>
        /// Returns the live list rather than a copy, so entries that InitDevicesForSwu(initials)
        /// appends later are visible to anyone holding the reference.
        /// </summary>
        public List<RecoveryDataItem> RecoveryDataItems
        {
            get { return _recoveryDataItems; }
        }

        /// <summary>
        /// Scale for folding the major and minor agent versions into one integer, major * 100 +
        /// minor; see IsDeviceSupportSwCapabilityMib.
        /// </summary>
        private const int MAJOR_AGENT_VERSION_MULT = 100;

        /// <summary>
        /// ISwuSettings is taken from the IoC container, so it must be registered before
        /// construction; the recovery list starts empty and is only appended to afterwards.
        /// </summary>
        public SoftwareUpgradeProvider(IBLService snmpService)
            : base(snmpService)
        {
            this._swuSettings = IoC.Get<ISwuSettings>();
            this._queriesHelper = new SwuQueriesHelper();
            this._mibDeviceType = MibDeviceTypes.Detector;
            _recoveryDataItems = new List<RecoveryDataItem>();
        }

        /// <summary>
        /// Re-runs discovery for the current devices. Every registration is dropped, and the
        /// devices to keep are copied into tempList before RemoveAllDevices runs. Each kept device
        /// is then added again with its stored credentials, so all of them go back through project
        /// detection.
        /// </summary>
        public override void InitDevicesForSwu()
        {
            IsAfterSwu = false;
            IsLoadingDevices = true;
            BasesList.Clear();

            var tempList = new List<IDeviceForSwu>();
            // Dropping each registration first lets RegisterDeviceToSnmpService create a fresh
            // entry for the same key on re-add. If the entry were still there, the re-add would
            // neither count nor query the device. The cast requires every listed device to be an
            // ISnmpBasedDeviceForSwu.
            DevicesForSwu.ForEach(device => {
                DeregisterRemoteDeviceFromSnmpService(device.IpAddress, ((ISnmpBasedDeviceForSwu)device).SessionId);
            });

            // Runs in both modes; the direct branch below repeats the update for every device
            // through the SwuSnmpBasedDeviceBase cast.
            DevicesForSwu.Where(d => d is ISwuDeviceUlc).ForEach(d =>
            {
                ((ISnmpBasedDeviceForSwu)(ISwuDeviceUlc)d).UpdateOriginalIpAndComuunity();
            });

            // Indirect modes keep only bases (ISwuDeviceBts or SwuDeviceHbsUlc). Their link
            // devices are queued again through WaitForAllDevicesFinishInit once each base finishes
            // initialising and reports its links.
            if (IsIndirectMode || IsIndirectSnmpRadius) {
                DevicesForSwu.Where(device => device is ISwuDeviceBts || device is SwuDeviceHbsUlc).ForEach(device => {
                    tempList.Add(device);
                });
            }
            else
            {
                UpdateOriginalIpAddress();
                DevicesForSwu.ForEach(device => tempList.Add(device));
            }

            RemoveAllDevices();

            // The query set is rebuilt with the two discovery stages: gather project, then
            // hardware attributes for devices whose agent version qualifies.
            _queries.Clear();
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SHDR_S_GET_HARDWARE_ATTRIBUTES, _mibDeviceType, 0);

            // With nothing to re-add, no reply is pending, so the loading flag is cleared here on
            // the UI thread.
            if (!tempList.Any()) {
                Dispatch.OnUiThread(() =>
                {
                    IsLoadingDevices = false;
                });
            }

            // OfType skips kept devices that are not SNMP-based. The privacy mode is read from
            // SwuSnmpBasedDeviceBase when the device is one; otherwise NoPrivacy is used. No SNMP
            // mode is passed, so the NoStatus default lets AddDevicesForSwu choose the version
            // again.
            foreach (var device in tempList.OfType<ISnmpBasedDeviceForSwu>())
            {
                GlobalMethods.Log("Indirect - Add device for swu: " + device.IpAddress, false);
                var bts = device as SwuSnmpBasedDeviceBase;
                var privMode = bts != null ? bts.PrivacyMode : GlobalConsts.SnmpV3PrivacyMode.NoPrivacy;
                AddDevicesForSwu(device.IpAddress, device.Community, device.SnmpUserName, device.SnmpPassword, device.AuthMode, privMode);
            }

            // If every add was a duplicate or already registered, the counter never rose and
            // nothing is waiting for a reply, so loading ends here.
            if (_devicesCounter <= 0)
            {
                Dispatch.OnUiThread(() =>
                {
                    IsLoadingDevices = false;
                });
            }
        }

        /// <summary>
        /// Requires every device in DevicesForSwu to be a SwuSnmpBasedDeviceBase; otherwise the
        /// cast throws InvalidCastException.
        /// </summary>
        private void UpdateOriginalIpAddress()
        {
                DevicesForSwu.ForEach(device => { ((SwuSnmpBasedDeviceBase)device).UpdateOriginalIpAndComuunity(); });
        }

        /// <summary>
        /// Starts discovery from a supplied list instead of the current devices. Each entry first
        /// becomes a RecoveryDataItem, appended after any items already held. It is then added with
        /// its own SNMP mode, so settings only choose the version for NoStatus entries, unless the
        /// settings object is an IRuntimeSettings.
        /// </summary>
        public override void InitDevicesForSwu(List<BLConsts.IpCommunityPair> initials)
        {
            IsAfterSwu = false;
            IsLoadingDevices = true;
            BasesList.Clear();
            // Unlike the parameterless overload, existing devices are neither deregistered nor
            // removed. An entry whose IP is already listed is rejected by AddDevicesForSwu, and
            // one that is already registered sends no query.
            _queries.Clear();

            foreach (var initial in initials) {
                var recoveryDataItem = new RecoveryDataItem(initial.Ip, initial.SerialNumber, initial.FreqId, initial.SectorId, initial.ChannelBandwidth, initial.CpuId);
                _recoveryDataItems.Add(recoveryDataItem);
            }

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, _mibDeviceType, 0);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.SHDR_S_GET_HARDWARE_ATTRIBUTES, _mibDeviceType, 0);

            foreach (var initial in initials) {
                AddDevicesForSwu(initial.Ip, initial.Community, initial.SnmpUserName, initial.SnmpPassword, initial.AuthMode, initial.PrivacyMode, initial.SnmpMode);
            }

            // No entry started a discovery, so no reply is pending and loading ends here.
            if (_devicesCounter <= 0)
            {
                Dispatch.OnUiThread(() =>
                {
                    IsLoadingDevices = false;
                });
            }
        }

        /// <summary>
        /// Builds devices for periodic logging directly from the API parameters, without the
        /// project-detection round trip. The project type comes from the configured device type,
        /// and the write community is used with the read community type. Each usable device is then
        /// driven by events: FinishInitialization requests product attributes, and
        /// FinishInitForPeriodicLogging marks success. FinishDueToConnectivityProblem marks
        /// failure, and both of these final outcomes report through FinishedPeriodicLoggingInit.
        /// </summary>
        public override void InitDevicesForPeriodicLogging(ApiParams apiParams)
        {
            // Caps the process-wide thread pool at 5 worker and 10 I/O completion threads, which
            // affects every thread-pool user in the process.
            ThreadPool.SetMaxThreads(5, 10);
            foreach (var item in apiParams.DevicesAccess)
            {
                // Session "0" marks a direct device and capability parsing is off, so
                // cpesFeaturesDict stays empty. Because a project type is given, sysObjectId stays
                // empty inside CreateDeviceForSwu. An eBtsUlc device therefore becomes a
                // SwuDeviceCpe outside indirect mode.
                var device = CreateDeviceForSwu(item.Ip, item.WriteCommunity, item.AuthUsername, item.AuthPassword, GlobalMethods.GetSnmpMode(item.Protocol), "0", GlobalConsts.eCommunityType.eRead, false, BLMethods.GetProjectType(item.DeviceType));
                // Devices created with status NotSupportedOrReachable get no handlers and are not
                // listed.
                if (device.Status != SwuStatus.NotSupportedOrReachable)
                {
                    device.IsInProcess = true;
                    device.FinishInitialization += WhenDeviceFinishInitForPeriodicLogging;
                    device.FinishInitForPeriodicLogging += WhenDeviceFinishInitGetInventory;
                    device.FinishDueToConnectivityProblem += DeviceOnFinishDueToConnectivityProblem;
                    Dispatch.OnUiThread(() =>
                    {
                        DevicesForSwu.Add(device);
                    });
                }
            }
        }

        /// <summary>
        /// Queues discovery for one device and returns false only when it is already listed: by
        /// OriginalIp in indirect modes, by IpAddress otherwise. Every other outcome returns true.
        /// That includes an IP already present in _resultsDictionary, in which case no query is
        /// sent and _devicesCounter is unchanged. Every call disables IsAddDeviceEnabled.
        /// </summary>
        public override bool AddDevicesForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode, GlobalConsts.SnmpMode snmpMode = GlobalConsts.SnmpMode.NoStatus)
        {
            var isPasted = false;
            if (IsIndirectMode || IsIndirectSnmpRadius)
            {
                // The cast requires every listed device to be an ISnmpBasedDeviceForSwu.
                isPasted = DevicesForSwu.Any(device => ((ISnmpBasedDeviceForSwu) device).OriginalIp.Equals(ipAddress));
            }
            else {
                isPasted = DevicesForSwu.Any(device => device.IpAddress.Equals(ipAddress));
            }

            if (isPasted)
            {
                return false;
            }

            GlobalMethods.Log("Indirect - Register device: " + ipAddress, false);
            if (RegisterDeviceToSnmpService(ipAddress))
            {
                // Counts one outstanding discovery; InitDeviceForSwu subtracts it when the reply
                // has produced a device.
                _devicesCounter++;
                var snmpVersionMode = snmpMode;
                // NoStatus leaves the version open. A setting of SnmpV2c gives SnmpV2c, and any
                // other setting, SnmpV1 included, gives Snmpv3. With a V1 setting the first query
                // goes out as Snmpv3, and DeviceProjectDetected retries over SnmpV2c on failure.
                if (snmpMode == GlobalConsts.SnmpMode.NoStatus)
                {
                    snmpVersionMode = _swuSettings.SwuSnmpVersion == GlobalConsts.SnmpMode.SnmpV2c ? GlobalConsts.SnmpMode.SnmpV2c : GlobalConsts.SnmpMode.Snmpv3;
                }

                // When the settings object is also an IRuntimeSettings, the same mapping overrides
                // even an explicit snmpMode from the caller.
                if (_swuSettings is IRuntimeSettings)
                {
                    snmpVersionMode = _swuSettings.SwuSnmpVersion == GlobalConsts.SnmpMode.SnmpV2c ? GlobalConsts.SnmpMode.SnmpV2c : GlobalConsts.SnmpMode.Snmpv3;
                    // The RADIUS path applies only when all of these hold: the device is not the
                    // one at the runtime settings' own IP, RADIUS authentication is required, and
                    // the caller's credentials equal the runtime user's. The internal-user access
                    // and pre-connect go out first, then the gather-project query with the
                    // caller's credentials. A scheduled retry is then registered for the device.
                    if (ipAddress != IoC.Get<IRuntimeSettings>().IpAddress && IoC.Get<IRuntimeSettings>().IsSnmpRadiusAuthenticationRequired && snmpUserName == IoC.Get<IRuntimeSettings>().SnmpUserName && snmpPassword == IoC.Get<IRuntimeSettings>().SnmpPassword)
                    {
                        SendUserAuthenticationRadiusAcessByInternalUser(ipAddress, community, snmpUserName, snmpPassword, snmpVersionMode, authMode, privMode);
                        SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, ipAddress, community, snmpUserName, snmpPassword, snmpVersionMode, "0", GlobalConsts.eCommunityType.eRead, authMode, privMode);
                        AddToShduleNewDevice(ipAddress, community, snmpUserName, snmpPassword, snmpVersionMode, authMode, privMode);
                    }
                    else
                    {
                        SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, ipAddress, community, snmpUserName, snmpPassword, snmpVersionMode, "0", GlobalConsts.eCommunityType.eRead, authMode, privMode);
                    }
                }
                else
                {
                    SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, ipAddress, community, snmpUserName, snmpPassword, snmpVersionMode, "0", GlobalConsts.eCommunityType.eRead, authMode, privMode);
                }
            }

            IsAddDeviceEnabled = false;
            return true;
        }

        /// <summary>
        /// Schedules UpdateRadiusCredentialForBase with this device's parameters under the
        /// eSwuUpdateRadiusCredentials action, passing RadiusSessionTimeOut as its timing and the
        /// callback wrapped in a WeakDelegate.
        /// </summary>
        private void AddToShduleNewDevice(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode)
        {
            var parameters = new DeviceParameters();
            parameters._ipAddress = ipAddress; parameters._community = community;
            parameters._snmpUserName = snmpUserName;
            parameters._snmpPassword = snmpPassword;
            parameters._snmpMode = snmpMode;
            parameters._authMode = authMode;
            parameters._privMode = privMode;
            var data = new SchedulerData(BLConsts.eMpScheduleActions.eSwuUpdateRadiusCredentials) { Data = parameters };
            _snmpService.AddActionToScheduler(data, IoC.Get<IRuntimeSettings>().RadiusSessionTimeOut, WeakDelegate.From<object>(UpdateRadiusCredentialForBase));
        }

        /// <summary>
        /// Scheduled callback that renews RADIUS access for one device; data must be a
        /// SchedulerData holding a boxed DeviceParameters, or the unboxing throws. If the device
        /// with that IP is listed and Inaccessible, its registration is restored when missing, and
        /// the internal-user access and a new gather-project query are sent. In every other case,
        /// including a device that is no longer listed, the scheduled action is removed.
        /// </summary>
        private void UpdateRadiusCredentialForBase(object data)
        {
            var schedulerData = data as SchedulerData;
            var _Parameters = (DeviceParameters)schedulerData.Data;
            IDeviceForSwu currentPointer = null;
            if (DevicesForSwu.Count() > 0) {
                // Takes the first listed device with a matching IP; the d != null guard skips null
                // entries.
                currentPointer = (DevicesForSwu.Where(d => d != null && d.IpAddress.Equals(_Parameters._ipAddress)).FirstOrDefault<IDeviceForSwu>());
            }

            if (currentPointer != null && currentPointer.Status == SwuStatus.Inaccessible) {
                if (!_resultsDictionary.ContainsKey(_Parameters._ipAddress))
                {
                    // The entry is missing after CreateDeviceForSwu has deregistered it during
                    // project detection. Re-registering gives the new reply a result dictionary
                    // and the DeviceDataUpdated callback.
                    RegisterDeviceToSnmpService(_Parameters._ipAddress);
                }
                SendUserAuthenticationRadiusAcessByInternalUser(_Parameters._ipAddress, _Parameters._community, _Parameters._snmpUserName, _Parameters._snmpPassword, _Parameters._snmpMode, _Parameters._authMode, _Parameters._privMode);
                SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, _Parameters._ipAddress, _Parameters._community, _Parameters._snmpUserName, _Parameters._snmpPassword, _Parameters._snmpMode, "0", GlobalConsts.eCommunityType.eRead, _Parameters._authMode,_Parameters._privMode);
            }
            else
            {
                // The removal names only the action type, not this device's parameters.
                _snmpService.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.eSwuUpdateRadiusCredentials);
            }

        }

        /// <summary>
        /// Obtains internal-user credentials for a RADIUS-protected device and primes the device
        /// with them. RadiusServiceParametersAccess receives the dictionary by ref and returns an
        /// event id; the two entries read afterwards serve as the internal user name and password.
        /// SetRadiusAttenticationAccess gets that id together with an eBtsUnii device built over
        /// Snmpv3 with those credentials. A RadiusPreConnect query with the same credentials
        /// follows.
        /// </summary>
        private void SendUserAuthenticationRadiusAcessByInternalUser(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode)
        {

            // Both keys exist before the call, so the indexer reads below find them as long as the
            // call leaves them in place.
            Dictionary<string, string> paramsDictionary = new Dictionary<string, string>();
            paramsDictionary.Add("InternalUserName", "");
            paramsDictionary.Add("InternalPassword", "");
            string nextSgEventId = BLMethods.RadiusServiceParametersAccess(ipAddress, snmpUserName, snmpPassword, ref paramsDictionary);
            // The device is built with swCapabilityEnabled true and project eBtsUnii.
            // CreateDeviceForSwu skips InitWithCapabililites for the user name
            // "swu-internal-user". It also keeps that user's device out of BasesList when no ULC
            // capability is found, RADIUS is required and the IP differs from the runtime
            // settings' IP.
            BLMethods.SetRadiusAttenticationAccess(CreateDeviceForSwu(ipAddress, community, paramsDictionary["InternalUserName"], paramsDictionary["InternalPassword"], GlobalConsts.SnmpMode.Snmpv3, "0", GlobalConsts.eCommunityType.eRead, true, GlobalConsts.eProjectType.eBtsUnii, authMode, privMode), nextSgEventId);
            SendProjectRequest(GlobalConsts.eQueryStages.RadiusPreConnect, ipAddress, community, paramsDictionary["InternalUserName"], paramsDictionary["InternalPassword"], GlobalConsts.SnmpMode.Snmpv3, "0", GlobalConsts.eCommunityType.eRead,authMode, privMode);
           
        }

        /// <summary>
        /// Adds each entry with SNMP mode NoStatus, so settings pick the version. The per-entry
        /// results are ignored: the method returns true even when every entry was a duplicate.
        /// </summary>
        public override bool AddDevicesForSwu(Dictionary<string, BLConsts.IpCommunityPair> dict)
        {
            dict.Keys.ForEach((a) =>
                {
                    AddDevicesForSwu(a, dict[a].Community, dict[a].SnmpUserName, dict[a].SnmpPassword, dict[a].AuthMode, dict[a].PrivacyMode);
                });

            // None of the entries started a discovery, so no reply is pending and loading ends
            // here.
            if (_devicesCounter <= 0)
            {
                Dispatch.OnUiThread(() =>
                {
                    IsLoadingDevices = false;
                });
            }

            return true;
        }

        /// <summary>
        /// Queues discovery for one link device reached through a base. It is registered under
        /// ip_sessionId and queried through the base's IP with the eSessionIdRead community type.
        /// The session is appended to the community: "public" with session "7" gives
        /// "public-remote7". Returns true in every case.
        /// </summary>
        private bool AddHsuDevicesForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privMode)
        {
            // A match only clears the loading flag and execution continues. If ip_sessionId is
            // still registered, the registration below returns false and no second query is sent.
            if (DevicesForSwu.Any(device => device.IpAddress.Equals(ipAddress) && ((ISnmpBasedDeviceForSwu) device).SessionId.Equals(sessionId)))
            {
                Dispatch.OnUiThread(() =>
                {
                    IsLoadingDevices = false;
                });
            }
            GlobalMethods.Log("Indirect - Register indirect device: " + ipAddress + "_" + sessionId, false);
            if (RegisterRemoteDeviceToSnmpService(ipAddress, sessionId))
            {
                _devicesCounter++;

                // Passes the base's SNMP mode as given; unlike AddDevicesForSwu, no settings-based
                // version choice is applied.
                SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, ipAddress, community + "-remote" + sessionId, snmpUserName, snmpPassword, snmpMode, sessionId, GlobalConsts.eCommunityType.eSessionIdRead,authMode,privMode);

            }
            return true;
        }

        /// <summary>
        /// Builds the device object for one address from the SNMP results stored under ip or
        /// ip_sessionId. When projectType is eUndetermined, the type is looked up from sysObjectID
        /// and the registration is then released; an explicit projectType skips both. The switch
        /// picks the class from project type, capability flags and mode. Unsupported combinations
        /// go to ProcessUknownProjectType, and a project type matching no case returns null.
        /// </summary>
        public override IDeviceForSwu CreateDeviceForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.eCommunityType communityType, bool swCapabilityEnabled, GlobalConsts.eProjectType projectType = GlobalConsts.eProjectType.eUndetermined, GlobalConsts.AuthenticationMode authMode = GlobalConsts.AuthenticationMode.usm, GlobalConsts.SnmpV3PrivacyMode privacyMode = GlobalConsts.SnmpV3PrivacyMode.NoPrivacy)
        {
            IDeviceForSwu result = null;
            var siteName = "";
            var previousDeviceIp = "";
            var previousCommunity = "";
            var deviceIp = ipAddress;
            // Find the link hsu of the device
            if (IsIndirectMode || IsIndirectSnmpRadius)
            {
                // For a link device (session other than "0") in indirect mode, the device IP comes
                // from the base's LinkHsusDict entry for this session. The base's ManagerIp and
                // community become the previous device's values. First() throws if no base with
                // this IP is listed, and the indexer throws if the session is not one of the
                // base's links.
                if ("0" != sessionId) {
                    var previousDevice = DevicesForSwu.Where(d => (d is ISwuDeviceBts || d is SwuDeviceHbsUlc) && d.IpAddress.Equals(ipAddress)).First();
                    if (previousDevice != null && (previousDevice is ISwuDeviceBts))
                    {
                        deviceIp = ((ISwuDeviceBts)previousDevice).LinkHsusDict[sessionId].Ip;
                        previousDeviceIp = previousDevice.ManagerIp;
                        previousCommunity = ((ISnmpBasedDeviceForSwu)(ISwuDeviceBts)previousDevice).Community;
                    }
                    else if (previousDevice != null && previousDevice is SwuDeviceHbsUlc)
                    {
                        deviceIp = ((SwuDeviceHbsUlc)previousDevice).LinkHsusDict[sessionId].Ip;
                        previousDeviceIp = previousDevice.ManagerIp;
                        previousCommunity = ((SwuDeviceHbsUlc)previousDevice).Community;
                    }
                }
            }

            // Same key scheme as the registration methods: ipAddress alone for session "0",
            // ipAddress + "_3" for session "3". An unregistered key yields an empty dictionary, so
            // every extraction below fails and the defaults stay.
            var resultsKey = "0" != sessionId ? ipAddress + "_" + sessionId : ipAddress;
            Dictionary<string, SNMPVariable> resultsToUse = _resultsDictionary.TryGetValue(resultsKey, out var registered) ? registered : new Dictionary<string, SNMPVariable>();
            var cpesFeaturesDict = new Dictionary<SwFeature, ISwFeatureLogic>();
            var isRequestToGatherCapabilitiesSucceededFlag = false;

            // Capabilities are parsed only on request. The flag is true only when
            // UpdateCapabililitesFromString reports success, and it gates the ULC branches below.
            if (swCapabilityEnabled)
            {
                TryExtractStringVal(resultsToUse, MibAttributes.SoftwareCapabilities + "0", out var swCapability);
                isRequestToGatherCapabilitiesSucceededFlag = BLMethods.UpdateCapabililitesFromString(swCapability, cpesFeaturesDict);
            }

            var sysObjectId = string.Empty;

            // If the project wasn't set
            if (projectType == GlobalConsts.eProjectType.eUndetermined)
            {
                // IToolAccess maps the OID when one is registered, otherwise the SNMP service
                // does. A failed extraction leaves eUndetermined, which ends in
                // ProcessUknownProjectType.
                if (TryExtractStringVal(resultsToUse, MibAttributes.SysObjectID + "0", out var oid))
                {
                    projectType = (IoC.Get<IToolAccess>() != null) ? (IoC.Get<IToolAccess>().GetMyProjectType(oid)) : (_snmpService.GetMyProjectType(oid));
                }

                sysObjectId = oid;
                // The registration is released once detection has read it.
                // UpdateRadiusCredentialForBase re-registers when the key is missing so that a
                // later query can get a reply.
                DeregisterRemoteDeviceFromSnmpService(ipAddress, sessionId);
            }

            if (TryExtractStringVal(resultsToUse, MibAttributes.SysName + "0", out var sysName))
            {
                siteName = sysName;
            }

            GlobalMethods.Log("Indirect - Create " + projectType + " device, ip_community: " + ipAddress + "_" + community, false);
            switch (projectType)
            {
                case GlobalConsts.eProjectType.eBtsUlc:
                    // eBtsUlc with a reported UlcBts capability becomes an HSU ULC. Otherwise,
                    // indirect mode marks it unsupported, a sysObjectID ending in ".3" still makes
                    // it an HSU ULC, and anything else becomes a plain CPE. The IsIndirectMode
                    // test comes first, so in that mode the ".3" check is never reached.
                    if (isRequestToGatherCapabilitiesSucceededFlag && cpesFeaturesDict[SwFeature.UlcBts].IsSupported())
                    {
                        result = new SwuDeviceHsuUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
                        {
                            SnmpMode = snmpMode,
                            AuthMode = authMode,
                            OriginalIp = deviceIp,
                            OriginalCommunity = previousCommunity,
                            ManagerIp = previousDeviceIp,
                            ProviderMode = ProviderMode,
                            PrivacyMode = privacyMode
                        };

                        IsUlcDeviceExist = true;

                    }
                    else if (IsIndirectMode)
                    {
                        result = ProcessUknownProjectType(ipAddress, community, snmpUserName, snmpPassword, snmpMode, sessionId, communityType, siteName, deviceIp, previousCommunity);
                    }
                    else if (sysObjectId.EndsWith(".3"))
                    {
                        result = new SwuDeviceHsuUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
                        {
                            SnmpMode = snmpMode,
                            AuthMode = authMode,
                            OriginalIp = deviceIp,
                            OriginalCommunity = previousCommunity,
                            ManagerIp = previousDeviceIp,
                            ProviderMode = ProviderMode,
                            PrivacyMode = privacyMode
                        };

                        IsUlcDeviceExist = true;
                    }
                    else
                    {
                        result = new SwuDeviceCpe(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
                        {
                            SnmpMode = snmpMode,
                            AuthMode = authMode,
                            OriginalIp = deviceIp,
                            OriginalCommunity = previousCommunity,
                            PrivacyMode = privacyMode
                        };
                    }
                    break;
                case GlobalConsts.eProjectType.eGsu:
                    // GSU and ISU devices get only the SNMP and authentication modes; privacy
                    // mode, original IP and provider mode are not set.
                    result = new SwuDeviceGsu(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode };
                    break;
                case GlobalConsts.eProjectType.eIsu:
                    result = new SwuDeviceIsu(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode };
                    break;
                case GlobalConsts.eProjectType.eBtsUnii:
                    // eBtsUnii with a reported UlcBts capability becomes a SwuDeviceHbsUlc base.
                    // Otherwise it becomes a SwuDeviceBts, which joins BasesList except in the
                    // internal-user case tested below.
                    if (isRequestToGatherCapabilitiesSucceededFlag && cpesFeaturesDict[SwFeature.UlcBts].IsSupported())
                    {
                        result = new SwuDeviceHbsUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode, ProviderMode = ProviderMode,
                            OriginalIp = deviceIp, PrivacyMode = privacyMode };
                        BasesList.Add(result);
                        IsUlcDeviceExist = true;
                    }
                    else
                    {
                        // only public-recover deviices
                        if (IoC.Get<IRuntimeSettings>() != null && ipAddress != IoC.Get<IRuntimeSettings>().IpAddress && IoC.Get<IRuntimeSettings>().IsSnmpRadiusAuthenticationRequired && snmpUserName == "swu-internal-user")
                        {
                            result = new SwuDeviceBts(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode, ProviderMode = ProviderMode,
                                OriginalIp = deviceIp, PrivacyMode = privacyMode };
                        }
                        else
                        {
                            result = new SwuDeviceBts(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode, ProviderMode = ProviderMode,
                                OriginalIp = deviceIp, PrivacyMode = privacyMode };
                            BasesList.Add(result);
                        }
                    }
                    break;
                case GlobalConsts.eProjectType.eWave1:
                    // eWave1 is always treated as a ULC base, without any capability check.
                    result = new SwuDeviceHbsUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType) { SnmpMode = snmpMode, AuthMode = authMode, ProviderMode = ProviderMode, OriginalIp = deviceIp, PrivacyMode = privacyMode};
                    BasesList.Add(result);
                    IsUlcDeviceExist = true;
                    break;
                case GlobalConsts.eProjectType.eAp5:
                    // eAp5 is unsupported only as a direct device (session "0") in indirect mode;
                    // as a link device it becomes an HSU ULC. IsUlcDeviceExist is set in both
                    // cases.
                    if (IsIndirectMode && "0" == sessionId)
                    {
                        result = ProcessUknownProjectType(ipAddress, community, snmpUserName, snmpPassword, snmpMode, sessionId, communityType, siteName, deviceIp, previousCommunity);
                    }
                    else
                    {
                        result = new SwuDeviceHsuUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
                        {
                            SnmpMode = snmpMode,
                            AuthMode = authMode,
                            OriginalIp = deviceIp,
                            OriginalCommunity = previousCommunity,
                            ManagerIp = previousDeviceIp,
                            ProviderMode = ProviderMode,
                            PrivacyMode = privacyMode
                        };
                    }

                    IsUlcDeviceExist = true;
                    break;
                // These types, and eUndetermined after a failed sysObjectID lookup, become default
                // devices with a not-supported status.
                case GlobalConsts.eProjectType.eUndetermined:
                case GlobalConsts.eProjectType.eCpe:
                case GlobalConsts.eProjectType.eBeacon:
                case GlobalConsts.eProjectType.eRdu:
                case GlobalConsts.eProjectType.eRdths:
                case GlobalConsts.eProjectType.eRu:
                    result = ProcessUknownProjectType(ipAddress, community, snmpUserName, snmpPassword, snmpMode, sessionId, communityType, siteName, deviceIp, previousCommunity);
                    break;
            }

            // The "swu-internal-user" device gets no capability initialisation, and a null result
            // is returned unchanged.
            if (result != null && snmpUserName != "swu-internal-user")
            {
                result.InitWithCapabililites(cpesFeaturesDict);
            }

            return result;
        }

        /// <summary>
        /// Logs the unrecognised type with a fixed message and builds a default device. Its status
        /// is IndirectModeNotSupported in indirect mode with session "0", and NotSupported
        /// otherwise, so IsIndirectSnmpRadius alone gives NotSupported. Callers pass the resolved
        /// device IP as previousDeviceIp, which for a link device is its LinkHsusDict entry's IP.
        /// </summary>
        private IDeviceForSwu ProcessUknownProjectType(string ipAddress, string community, string snmpUserName,
            string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.eCommunityType communityType,
            string siteName, string previousDeviceIp, string previousCommunity)
        {
            var errorMsg = "Empty string";
            ErrorLogger.addToLog(string.Format("ERROR::DeviceProjectDetected - Project Type unrecognized ({0})", errorMsg), string.Empty);
            IDeviceForSwu result = CreateDefaultDeviceForSwu(ipAddress, community, snmpUserName, snmpPassword, sessionId,
                communityType, previousDeviceIp, previousCommunity, siteName);
            result.Status = IsIndirectMode && "0" == sessionId ? SwuStatus.IndirectModeNotSupported : SwuStatus.NotSupported;
            return result;
        }

        /// <summary>
        /// Sends one stage to one device through the SNMP service queue, using the variable list
        /// that BuildVariablesList returns for the stage. When that list is empty nothing is
        /// enqueued. DeviceDataUpdated dispatches on the stage carried by each reply.
        /// </summary>
        private void SendProjectRequest(GlobalConsts.eQueryStages stage, string ip, string communityString, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.eCommunityType communityType, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privacyMode)
        {
            var variablesList = BuildVariablesList(stage);
            if (variablesList.Count > 0)
            {
                BLQueryMP query = new BLQueryMP(stage, communityType, variablesList, sessionId)
                {
                    CommunityString = communityString,
                    IPAddress = ip,
                    SnmpMode = snmpMode,
                    SnmpUserName = snmpUserName,
                    SnmpPassword = snmpPassword,
                    AuthMode = authMode,
                    PrivacyMode = privacyMode
                };
                _snmpService.EnqueueQuery(query, communityType);
            }
        }

        /// <summary>
        /// Decides from the gathered agent version whether to request the hardware-attribute stage.
        /// The key must be registered, because the indexer throws otherwise.
        /// </summary>
        private bool IsDeviceSupportSwCapabilityMib(string ipAddress, string sessionId)
        {
            int minorVer = 0;
            var resultsKey = "0" != sessionId ? ipAddress + "_" + sessionId : ipAddress;
            Dictionary<string, SNMPVariable> resultsToUse = _resultsDictionary[resultsKey];
            var majorAgentVer = 0;
            var isSupported = false;
            // minorVer receives the major version first. For example, major 31 and minor 55 give
            // 31 * 100 + 55 = 3155.
            if (TryExtractIntVal(resultsToUse, MibAttributes.MajorAgentVersion + "0", out minorVer)) { majorAgentVer = minorVer*MAJOR_AGENT_VERSION_MULT; }

            if (TryExtractIntVal(resultsToUse, MibAttributes.MinorAgentversion + "0", out minorVer)) { majorAgentVer += minorVer; }

            // The threshold is 31.55 * 100 = 3155.0, so 31.55 qualifies, 31.54 (3154) does not and
            // 32.0 (3200) does. If the major is missing, the total is the minor alone.
            if (majorAgentVer >= 31.55 * MAJOR_AGENT_VERSION_MULT) {
                isSupported = true;
            }

            return isSupported;
        }

        /// <summary>
        /// Handles the gather-project reply. On success, agents at 31.55 or later get the
        /// hardware-attribute stage, whose reply builds the device with capabilities; older ones
        /// are built immediately without capabilities. On failure, a Snmpv3 or NoStatus attempt is
        /// retried over SnmpV2c while the settings say SnmpV1. A failed reply carrying SnmpV2c does
        /// not qualify again, and any such failure builds a default device.
        /// </summary>
        private void DeviceProjectDetected(MessageBaseEventArgs e)
        {
            var ipAddress = e.RemoteIPEndPoint.Address.ToString().ToLower();
            var communityType = e.Community;
            string communityString = e.CommunityString;
            string snmpUserName = e.SnmpUserName;
            string snmpPassword = e.SnmpPassword;
            string sessionId = e.SessionID;
            GlobalConsts.AuthenticationMode authMode = e.AuthMode;
            GlobalConsts.SnmpV3PrivacyMode privacyMode = e.PrivacyMode;

            GlobalMethods.Log("Indirect - Device: " + ipAddress + "_" + e.SessionID + " is return from project detection", false);
            if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.Success)
            {
                if (IsDeviceSupportSwCapabilityMib(ipAddress, e.SessionID))
                {
                    SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GET_HARDWARE_ATTRIBUTES, ipAddress, communityString, snmpUserName, snmpPassword, e.SnmpMode, sessionId, communityType, authMode, privacyMode);
                }
                else
                {
                    InitDeviceForSwu(e, false);
                }
            }
            else {
                if (e.SnmpMode == GlobalConsts.SnmpMode.Snmpv3 || e.SnmpMode == GlobalConsts.SnmpMode.NoStatus)
                {
                    if (_swuSettings.SwuSnmpVersion == GlobalConsts.SnmpMode.SnmpV1)
                    {
                        SendProjectRequest(GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT, ipAddress, communityString, snmpUserName, snmpPassword, GlobalConsts.SnmpMode.SnmpV2c, sessionId, communityType, authMode, privacyMode);
                        // Returning leaves _devicesCounter unchanged, because the device is still
                        // waiting for the retried reply.
                        return;
                    }
                }

                // InitDeviceForSwu gives the default device RecoverToPublic, or
                // DevicePolicyForbidsToOpenSessions when the error is AcessToTunnelDenied.
                InitDeviceForSwu(e, true);
            }
        }

        /// <summary>
        /// Creates the device for one reply and accounts for it. With isDefualt, a default device
        /// is built from the address alone; otherwise CreateDeviceForSwu works from the gathered
        /// results, parsing capabilities only for hardware-attribute replies. Either way, one
        /// outstanding discovery is subtracted and the device is appended to DevicesForSwu on the
        /// UI thread.
        /// </summary>
        private void InitDeviceForSwu(MessageBaseEventArgs e, bool isDefualt, bool swCapabilityEnabled = false)
        {
            IDeviceForSwu device;
            var ipAddress = e.RemoteIPEndPoint.Address.ToString().ToLower();
            string communityString = e.CommunityString;
            string snmpUserName = e.SnmpUserName;
            string snmpPassword = e.SnmpPassword;
            var isDefaultResult = false;

            if (isDefualt)
            {
                var oriignalManagerIp = ipAddress;
                var originalCommunity = communityString;
                if (IsIndirectMode || IsIndirectSnmpRadius)
                {
                    // A link device in indirect mode takes its link entry's IP and the base's
                    // community. An ISwuDeviceBts base is searched first and a SwuDeviceHbsUlc
                    // base second, and the indexer throws if the base has no link for this
                    // session.
                    if ("0" != e.SessionID) {
                        var previousDevice = (ISwuDeviceBts)DevicesForSwu.Where(d => d is ISwuDeviceBts && d.IpAddress.Equals(ipAddress)).FirstOrDefault();
                        if (previousDevice != null)
                        {
                            oriignalManagerIp = previousDevice.LinkHsusDict[e.SessionID].Ip;
                            originalCommunity = ((ISnmpBasedDeviceForSwu)previousDevice).Community;
                        }
                        else
                        {
                            var previousHsuDevice = (SwuDeviceHbsUlc)DevicesForSwu.Where(d => d is SwuDeviceHbsUlc && d.IpAddress.Equals(ipAddress)).FirstOrDefault();
                            if (previousHsuDevice != null)
                            {
                                oriignalManagerIp = previousHsuDevice.LinkHsusDict[e.SessionID].Ip;
                                originalCommunity = previousHsuDevice.Community;
                            }

                        }
                    }
                }


                // The chosen IP serves both as the device address and as its previous IP; then the
                // registration for the reply's ip and session is released.
                device = CreateDefaultDeviceForSwu(oriignalManagerIp, communityString, snmpUserName, snmpPassword, e.SessionID, e.Community, oriignalManagerIp, originalCommunity, "");
                DeregisterRemoteDeviceFromSnmpService(ipAddress, e.SessionID);
                device.Status = e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.AcessToTunnelDenied ? SwuStatus.DevicePolicyForbidsToOpenSessions : SwuStatus.RecoverToPublic;
                GlobalMethods.Log("Indirect - Device " + device.IpAddress + "  Status: " + device.Status, false);
                isDefaultResult = true;
            }
            else
            {
                device = CreateDeviceForSwu(ipAddress, communityString, snmpUserName, snmpPassword, e.SnmpMode, e.SessionID, e.Community, swCapabilityEnabled, GlobalConsts.eProjectType.eUndetermined, e.AuthMode, e.PrivacyMode);
                // Only valid devices wait for FinishInitialization; invalid ones are completed
                // directly below.
                if (device.IsValid)
                {
                    device.FinishInitialization += WaitForAllDevicesFinishInit;
                }
            }

            // The floor at zero keeps replies without a matching increment, such as those after
            // UpdateRadiusCredentialForBase, from driving the counter negative.
            lock (_lockObject)
            {
                if (_devicesCounter > 0)
                {
                    _devicesCounter--;
                }

                Dispatch.OnUiThread(() => { DevicesForSwu.Add(device); });
            }

            // Default and invalid devices never receive the FinishInitialization handler, so
            // completion runs here directly and the loading state still advances.
            if (isDefaultResult || !device.IsValid)
            {
                WaitForAllDevicesFinishInit(device);
            }
        }

        /// <summary>
        /// Completion handler for each device. In indirect modes, a base that allows sessions and
        /// has links queues those links and ends loading at once, without checking the counter.
        /// Otherwise loading ends only when _devicesCounter is zero and no SNMP-based device is
        /// still uninitialised, so the last device to finish clears the flag.
        /// </summary>
        private void WaitForAllDevicesFinishInit(IDeviceForSwu sender)
        {
            // Removing the handler first makes it run once per subscription. For default devices
            // it was never added, and the removal does nothing.
            sender.FinishInitialization -= WaitForAllDevicesFinishInit;
            GlobalMethods.Log("Indirect - Device ip_comunity: " + sender.IpAddress + "_" + ((ISnmpBasedDeviceForSwu)sender).Community + " finish init ", false);
            if (IsIndirectMode || IsIndirectSnmpRadius)
            {
                // If one of the link hsu devices is supported - there is a status for the base
                if (sender is ISwuDeviceBts)
                {
                    var bts = sender as ISwuDeviceBts;
                    if (SwuStatus.SessionsNotAllowed != bts.Status && bts.LinkHsusDict.Count > 0)
                    {
                        if (bts.InDirectSupported || IsIndirectSnmpRadius)
                        {
                            // ISwuDeviceBts bases queue their links only when the IP stack is not
                            // Ipv4; the SwuDeviceHbsUlc branch has no such check. Loading ends
                            // either way.
                            if (GlobalConsts.IpStack.Ipv4 != bts.IpStack)
                            {
                                AddIndirectDevicesForBts(sender as ISwuDeviceBts);
                            }
                        }

                        Dispatch.OnUiThread(() =>
                        {
                            IsLoadingDevices = false;
                        });
                        return;
                    }
                }
                else if (sender is SwuDeviceHbsUlc)
                {
                    var bts = sender as SwuDeviceHbsUlc;
                    if (SwuStatus.SessionsNotAllowed != bts.Status && bts.LinkHsusDict.Count > 0)
                    {
                        if (bts.InDirectSupported || IsIndirectSnmpRadius)
                        {
                            AddIndirectDevicesForBts(sender as SwuDeviceHbsUlc);
                        }

                        Dispatch.OnUiThread(() =>
                        {
                            IsLoadingDevices = false;
                        });
                        return;
                    }
                }
            }

            // Discoveries still outstanding will each reach this handler, so the last one to
            // finish decides.
            if (_devicesCounter > 0)
                return;

            // If all the devices which continue that device have finished the init
            if (DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().Any(a => !a.IsInitialized))
            {
                return;
            }

            Dispatch.OnUiThread(() =>
            {
                IsLoadingDevices = false;
            });
        }

        /// <summary>
        /// First step of the periodic-logging chain: after initialisation, the device is asked for
        /// its product attributes. Devices that are not SNMP-based stop here.
        /// </summary>
        private void WhenDeviceFinishInitForPeriodicLogging(IDeviceForSwu sender)
        {
            sender.FinishInitialization -= WhenDeviceFinishInitForPeriodicLogging;
            var device = sender as ISnmpBasedDeviceForSwu;
            if (device == null)
            {
                return;
            }

            device.GetProductAttributes();
        }

        /// <summary>
        /// Second step: the device finished its periodic-logging initialisation, so it is marked
        /// successful and reported.
        /// </summary>
        private void WhenDeviceFinishInitGetInventory(IDeviceForSwu sender)
        {
            sender.FinishInitForPeriodicLogging -= WhenDeviceFinishInitGetInventory;
            var device = sender as ISnmpBasedDeviceForSwu;
            if (device == null)
            {
                return;
            }
            device.IsFinishedSuccessfully = true;
            FinishedPeriodicLoggingInit(device);
        }

        /// <summary>
        /// Failure path: the connectivity and FinishInitialization handlers are removed, and the
        /// device is marked initialised but unsuccessful. It is then reported through both the
        /// connectivity callback and the periodic-logging callback.
        /// </summary>
        private void DeviceOnFinishDueToConnectivityProblem(IDeviceForSwu sender)
        {
            sender.FinishDueToConnectivityProblem -= DeviceOnFinishDueToConnectivityProblem;
            sender.FinishInitialization -= WhenDeviceFinishInitForPeriodicLogging;
            var device = sender as ISnmpBasedDeviceForSwu;
            if (device == null)
            {
                return;
            }

            device.IsFinishedSuccessfully = false;
            device.IsInitialized = true;
            FinishedDueToConnectivityProblem(device);
            FinishedPeriodicLoggingInit(device);
        }

        /// <summary>
        /// Queues discovery of every link device of a base, reusing the base's address and
        /// credentials with each link's session id. The privacy mode comes from
        /// SwuSnmpBasedDeviceBase when the base is one, otherwise NoPrivacy is used.
        /// </summary>
        private void AddIndirectDevicesForBts(ISwuDeviceBts bts)
        {
            GlobalMethods.Log("Indirect - Add indirect cpes of base: " + bts.IpAddress, false);
            var device = bts as SwuSnmpBasedDeviceBase;
            var privMode = device != null ? device.PrivacyMode : GlobalConsts.SnmpV3PrivacyMode.NoPrivacy;
            foreach (ISwuDeviceCpeForIndirectConnection link in bts.LinkHsusDict.Values)
            {
                AddHsuDevicesForSwu(bts.IpAddress, bts.Community, bts.SnmpUserName, bts.SnmpPassword, bts.SnmpMode, link.SessionId, bts.AuthMode, privMode);
            }
        }


        /// <summary>
        /// Counterpart for ULC bases; the base is assigned to SwuSnmpBasedDeviceBase without a
        /// cast, so its own privacy mode is used.
        /// </summary>
        private void AddIndirectDevicesForBts(SwuDeviceHbsUlc bts)
        {
            GlobalMethods.Log("Indirect - Add indirect cpes of base: " + bts.IpAddress, false);
            SwuSnmpBasedDeviceBase device = bts;
            var privMode = device != null ? device.PrivacyMode : GlobalConsts.SnmpV3PrivacyMode.NoPrivacy;
            foreach (ISwuDeviceCpeForIndirectConnection link in bts.LinkHsusDict.Values)
            {
                AddHsuDevicesForSwu(bts.IpAddress, bts.Community, bts.SnmpUserName, bts.SnmpPassword, bts.SnmpMode, link.SessionId, bts.AuthMode, privMode);
            }
        }

        /// <summary>
        /// Removes the entry for ip, or for ip_sessionId when the session is not "0". The service
        /// is told to deregister even when no local entry existed.
        /// </summary>
        private void DeregisterRemoteDeviceFromSnmpService(string ipAddress, string sessionId)
        {
            lock (_resultLockObject)
            {
                var ipWithSessionId = ipAddress;
                if ("0" != sessionId)
                {
                    ipWithSessionId = ipAddress + "_" + sessionId;
                }

                if (_resultsDictionary.ContainsKey(ipWithSessionId))
                {
                    _resultsDictionary.Remove(ipWithSessionId);
                }

                _snmpService.ResultsDeRegistration(ipAddress, sessionId);
            }
        }

        /// <summary>
        /// Returns true only when a new entry is created; a null or already registered IP gives
        /// false, which callers take to mean nothing to query. The same dictionary instance is
        /// stored in _resultsDictionary and handed to the service with session "0" and the
        /// DeviceDataUpdated callback.
        /// </summary>
        private bool RegisterDeviceToSnmpService(string ipAddress)
        {
            lock (_resultLockObject)
            {
                if (ipAddress != null && !_resultsDictionary.ContainsKey(ipAddress))
                {
                    var results = new Dictionary<string, SNMPVariable>();
                    _resultsDictionary.Add(ipAddress, results);
                    _snmpService.ResultsRegistration(results, ipAddress, "0", WeakDelegate.From<object, MessageBaseEventArgs>(DeviceDataUpdated));
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Keyed by ipAddress + "_" + sessionId, so a base IP can hold one entry per link session
        /// beside its own plain-IP entry.
        /// </summary>
        private bool RegisterRemoteDeviceToSnmpService(string ipAddress, string sessionId)
        {
            lock (_resultLockObject)
            {
                if (!_resultsDictionary.ContainsKey(ipAddress + "_" + sessionId))
                {
                    var results = new Dictionary<string, SNMPVariable>();
                    _resultsDictionary.Add(ipAddress + "_" + sessionId, results);
                    _snmpService.ResultsRegistration(results, ipAddress, sessionId, WeakDelegate.From<object, MessageBaseEventArgs>(DeviceDataUpdated));
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Single callback for every registration made here, dispatched on the stage the reply
        /// carries. Gather-project replies go to DeviceProjectDetected, and hardware-attribute
        /// replies build the device with capabilities. Any other stage, RadiusPreConnect included,
        /// is only logged.
        /// </summary>
        private void DeviceDataUpdated(Object sender, MessageBaseEventArgs e)
        {
            if (e == null)
            {
                ErrorLogger.addToLog("ERROR::DeviceDataUpdated - MessageBaseEventArgs is null", string.Empty);
                return;
            }

            switch (e.QueryStage)
            {
                case GlobalConsts.eQueryStages.SHDR_S_GATHER_PROJECT:
                    DeviceProjectDetected(e);
                    break;

                case GlobalConsts.eQueryStages.SHDR_S_GET_HARDWARE_ATTRIBUTES:
                    InitDeviceForSwu(e, false, true);
                    break;

                default:
                    ErrorLogger.addToLog(string.Format("ERROR::DeviceDataUpdated - Query stage not recognized ({0})"
                        , e.QueryStage), string.Empty);
                    break;
            }
        }
    }
}
