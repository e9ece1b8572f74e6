/*
 * Discovers devices for software upgrade one IP at a time: each queued device is first contacted
 * over telnet and then queried over SNMP for its project identity. A queue of DeviceForInit
 * entries drives the chain, and each step that finishes or skips a device dequeues the next one.
 * When the SNMP project response arrives through DeviceDataUpdated, a typed device object is
 * created from the collected results and added to DevicesForSwu on the UI thread. _devicesCounter
 * counts telnet connections still waiting for an answer, and _resultsDictionary holds one result
 * map per IP while it is being queried; both are shared with callback threads under locks.
 * IsLoadingDevices is cleared only when the counter reaches zero and every SNMP-based device
 * reports it is initialized.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALCommon.Services;
using WmuxDALIntefaces;
using System.Diagnostics.Contracts;
using System.Windows.Threading;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SoftwareUpgradeProviderRadius : SoftwareUpgradeProviderBase
    {
        public bool IsCommunityRequired
        {
            get; set;
        }

        private ISwuSettings _swuSettings;
        private QueriesHelper _queriesHelper;
        /// <summary>
        /// Passed to FillQuery to choose which MIB query set the project stage uses; the
        /// constructor sets it to Detector.
        /// </summary>
        protected MibDeviceTypes _mibDeviceType;

        /// <summary>
        /// Holds the devices still waiting to be contacted. The instance is cleared and reused
        /// across calls, so a new Init or AddDevicesForSwu(dict) discards any entries still pending
        /// from an earlier run.
        /// </summary>
        Queue<DeviceForInit> _devicesForInit;

        public SoftwareUpgradeProviderRadius(IBLService snmpService)
            : base(snmpService)
        {
            _swuSettings = IoC.Get<ISwuSettings>();
            _queriesHelper = new SwuQueriesHelper();
            _mibDeviceType = MibDeviceTypes.Detector;
        }

        public override void InitDevicesForSwu()
        {
            IsAfterSwu = false;
            IsLoadingDevices = true;
            BasesList.Clear();

            // The current devices are copied before RemoveAllDevices empties the list, because
            // their credentials are needed to query them again.
            var _devices = new IDeviceForSwu[DevicesForSwu.Count];
            DevicesForSwu.CopyTo(_devices, 0);

            RemoveAllDevices();

            _queries.Clear();
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.Stage5Project, _mibDeviceType, 0L);

            if (_devicesForInit != null)
            {
                _devicesForInit.Clear();
            }
            else
            {
                _devicesForInit = new Queue<DeviceForInit>();
            }

            // Only SNMP-based devices are queued again; any other device in the copy is dropped
            // without being requeued.
            foreach (var device in _devices.OfType<ISnmpBasedDeviceForSwu>())
            {
                _devicesForInit.Enqueue(new DeviceForInit(device.IpAddress, device.Community, device.SnmpUserName, device.SnmpPassword));
            }

            // Starts the chain with the first queued device. On an empty queue nothing is
            // contacted and loading ends at once.
            if (_devicesForInit.Count == 0)
            {
                IsLoadingDevices = false;
            }

            DequeueDeviceForInit();
        }

        /// <summary>
        /// Same as the parameterless overload, but the queue comes from the given pairs and the
        /// existing DevicesForSwu entries are not removed, so a pair whose IP is already listed is
        /// skipped later in ConnectViaTelnet.
        /// </summary>
        public override void InitDevicesForSwu(List<IpCommunityPair> initials)
        {
            IsAfterSwu = false;
            IsLoadingDevices = true;
            BasesList.Clear();

            _queries.Clear();
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.Stage5Project, _mibDeviceType, 0L);

            if (_devicesForInit != null)
            {
                _devicesForInit.Clear();
            }
            else
            {
                _devicesForInit = new Queue<DeviceForInit>();
            }

            foreach (IpCommunityPair p in initials)
            {
                _devicesForInit.Enqueue(new DeviceForInit(p.Ip, p.Community, p.SnmpUserName, p.SnmpPassword));
            }

            if (_devicesForInit.Count == 0)
            {
                IsLoadingDevices = false;
            }

            DequeueDeviceForInit();
        }

        /// <summary>
        /// Advances the chain by one device. The sleep blocks whichever thread calls it for two
        /// seconds, including the SNMP response path that reaches it through DeviceProjectDetected.
        /// </summary>
        private void DequeueDeviceForInit()
        {
            if (_devicesForInit != null && _devicesForInit.Count > 0)
            {
                var device = _devicesForInit.Dequeue();
                Thread.Sleep(2000); //to let device close the connection
                this.ConnectViaTelnet(device.Ip, device.Community, device.User, device.Pswd);
            }
        }

        /// <summary>
        /// Connects to one device at once without using the queue, and reports true whatever
        /// happens later.
        /// </summary>
        public override bool AddDevicesForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.AuthenticationMode authMode, GlobalConsts.SnmpV3PrivacyMode privacyMode, GlobalConsts.SnmpMode snmpMode = default(GlobalConsts.SnmpMode))
        {
            this.ConnectViaTelnet(ipAddress, community, snmpUserName, snmpPassword);
            return true;
        }

        public override bool AddDevicesForSwu(Dictionary<string, IpCommunityPair> dict)
        {
            if (_devicesForInit != null)
            {
                _devicesForInit.Clear();
            }
            else
            {
                _devicesForInit = new Queue<DeviceForInit>();
            }

            // The dictionary key is used as the IP; the value supplies the community and SNMPv3
            // credentials.
            dict.Keys.ForEach(a => _devicesForInit.Enqueue(new DeviceForInit(a, dict[a].Community, dict[a].SnmpUserName, dict[a].SnmpPassword)));

            DequeueDeviceForInit();

            return true;
        }

        /// <summary>
        /// Builds a device object from the SNMP results already stored for this IP, so it must run
        /// before the IP's result map is removed. Project types not named in the switch leave the
        /// device null, and Init is then skipped.
        /// </summary>
        public override IDeviceForSwu CreateDeviceForSwu(string ipAddress, string community, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode, string sessionId, GlobalConsts.eCommunityType communityType, bool SwCapabilityEnabled, GlobalConsts.eProjectType projectType = GlobalConsts.eProjectType.Unrecognized, GlobalConsts.AuthenticationMode authMode = GlobalConsts.AuthenticationMode.MD5, GlobalConsts.SnmpV3PrivacyMode privacyMode = GlobalConsts.SnmpV3PrivacyMode.DES)
        {
            string result;
            IDeviceForSwu device = null;
            string pn = "Empty string";
            string deviceName = "";
            string managerCommunity = "";
            string szMainIp = ipAddress;

            // In indirect mode a non-zero session refers to a link behind a BTS manager at the
            // same IP; the link's own IP and the manager's community are taken for the default
            // device.
            if (IsIndirectMode && "0" != sessionId)
            {
                ISwuDeviceBts deviceManager = (ISwuDeviceBts)DevicesForSwu.Where(d => (d is ISwuDeviceBts) && (d.IpAddress.Equals(ipAddress))).First();

                if (deviceManager != null)
                {
                    szMainIp = deviceManager.LinkHsusDict[sessionId].Ip;
                    managerCommunity = deviceManager.Community;
                }
            }

            // Results for a session are keyed by IP and session, so IP "A" with session "3" gives
            // "A_3"; session "0" uses the plain IP.
            var resultsDicKey = ("0" != sessionId) ? (ipAddress + "_" + sessionId) : ipAddress;

            var resultsDictionary = _resultsDictionary[resultsDicKey];

            // The project type is read from sysObjectID.0 and mapped by the SNMP service. If that
            // value is missing, pn keeps its placeholder text and the type stays Unrecognized,
            // which leads to the default device below.
            if (projectType == GlobalConsts.eProjectType.Unrecognized)
            {
                if (TryExtractStringVal(resultsDictionary, MibAttributes.SysObjectID + "0", out result))
                {
                    pn = result;
                    projectType = _snmpService.GetMyProjectType(pn);
                }

                // Once the project is known the IP no longer needs SNMP results, so its map and
                // service registration are dropped here.
                this.DeregisterDeviceFromSnmpService(ipAddress);
            }

            if (TryExtractStringVal(resultsDictionary, MibAttributes.SysName + "0", out result))
            {
                deviceName = result;
            }

            switch (projectType)
            {
                case GlobalConsts.eProjectType.Cpe:

                    // Each recognized type gets its own device class, always with session "0", the
                    // SnmpMo community type and the SNMP mode that produced the response.
                    device = new SwuDeviceCpe(_snmpService, ipAddress, community, snmpUserName, snmpPassword, "0", GlobalConsts.eCommunityType.SnmpMo)
                    {
                        SnmpMode = snmpMode,
                    };

                    break;

                case GlobalConsts.eProjectType.gsu:

                    device = new SwuDeviceGsu(_snmpService, ipAddress, community, snmpUserName, snmpPassword, "0", GlobalConsts.eCommunityType.SnmpMo)
                    {
                        SnmpMode = snmpMode
                    };

                    break;

                case GlobalConsts.eProjectType.isu:

                    device = new SwuDeviceIsu(_snmpService, ipAddress, community, snmpUserName, snmpPassword, "0", GlobalConsts.eCommunityType.SnmpMo)
                    {
                        SnmpMode = snmpMode
                    };

                    break;

                case GlobalConsts.eProjectType.BTS:

                    device = new SwuDeviceBts(_snmpService, ipAddress, community, snmpUserName, snmpPassword, "0", GlobalConsts.eCommunityType.SnmpMo)
                    {
                        SnmpMode = snmpMode
                    };
                    break;

                case GlobalConsts.eProjectType.HsuUlc:

                    device = new SwuDeviceHsuUlc(_snmpService, ipAddress, community, snmpUserName, snmpPassword, "0", GlobalConsts.eCommunityType.SnmpMo)
                    {
                        SnmpMode = snmpMode
                    };
                    break;

                // These types have no dedicated upgrade device here, so a default device is built
                // and marked UnrecognizedProject.
                case GlobalConsts.eProjectType.Unrecognized:
                case GlobalConsts.eProjectType.Cmts:
                case GlobalConsts.eProjectType.Nvg300Hsu:
                case GlobalConsts.eProjectType.Radius:
                case GlobalConsts.eProjectType.EClr:
                case GlobalConsts.eProjectType.bdApp:
                case GlobalConsts.eProjectType.sbu:


                    ErrorLogger.addToLog(
                        string.Format("ERROR::DeviceProjectDetected - Project Type unrecognized ({0})", pn), string.Empty, LogLevel.Error);

                    device = CreateDefaultDeviceForSwu(ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType, szMainIp, managerCommunity, deviceName);

                    device.Status = SwuStatus.UnrecognizedProject;
                    break;
            }

            if (device != null)
            {
                device.Init();
            }

            return device;
        }

        /// <summary>
        /// Sends one SNMP query for the stage. When BuildVariablesList returns no variables nothing
        /// is sent, and no response will arrive to advance the queue.
        /// </summary>
        private void SendProjectRequest(GlobalConsts.eQueryStages stage, string ip, string communityString, string snmpUserName, string snmpPassword, GlobalConsts.SnmpMode snmpMode)
        {
            List<string> variables = BuildVariablesList(stage);

            if (variables.Count > 0)
            {
                var massage = new BLQueryMP(stage, GlobalConsts.eCommunityType.SnmpMo, variables, "0", GlobalConsts.eBusinessLogicTypes.SoftwareUpgrade)
                {
                    CommunityString = communityString,
                    IPAddress = ip,
                    SnmpMode = snmpMode,
                    SnmpUserName = snmpUserName,
                    SnmpPassword = snmpPassword
                };

                _snmpService.EnqueueQuery(massage, GlobalConsts.eCommunityType.SnmpMo);
            }
        }

        /// <summary>
        /// Handles the project-stage response for one IP. The success and error paths both start
        /// the next queued device, so the chain continues whether or not this device answered.
        /// </summary>
        private void DeviceProjectDetected(MessageBaseEventArgs e)
        {
            IDeviceForSwu device;

            string ip = e.RemoteIPEndPoint.Address.ToString().ToLower();
            string community = e.CommunityString;
            var user = e.SnmpUserName;
            var password = e.SnmpPassword;
            var afterError = false;

            if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.NoError)
            {
                // On success the next device is started before this one is built, so its
                // connection overlaps the creation and initialization of this device.
                if (_devicesForInit != null && _devicesForInit.Count > 0)
                {
                    DequeueDeviceForInit();
                }

                device = CreateDeviceForSwu(ip, community, user, password, e.SnmpMode, e.SessionID, e.Community, false);

                if (device.IsValid)
                {
                    // A valid device ends its part of loading later, when it raises
                    // FinishInitialization.
                    device.FinishInitialization += WaitForAllDevicesFinishInit;
                }
            }
            else
            {
                // A failed SNMPv3 query while the settings ask for V1 is retried once as V2. This
                // return skips device creation, the counter and the dequeue, leaving the retry's
                // response to do them.
                if ((e.SnmpMode == GlobalConsts.SnmpMode.V3AuthNoPriv) && (_swuSettings.SwuSnmpVersion == GlobalConsts.SnmpMode.V1))
                {
                    SendProjectRequest(GlobalConsts.eQueryStages.Stage5Project, ip, community, user, password, GlobalConsts.SnmpMode.V2);
                    return;
                }

                // The device is created while the IP's result map still exists, since
                // CreateDeviceForSwu reads it; the map is removed right after.
                device = CreateDeviceForSwu(ip, community, user, password, e.SnmpMode, e.SessionID, e.Community, false);

                DeregisterDeviceFromSnmpService(ip);

                // A ZeroString error is reported as a wrong community; every other SNMP error as
                // the daemon not running.
                device.Status = (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ZeroString) ? SwuStatus.WrongCommunity : SwuStatus.DeamonNotRunning;

                afterError = true;

                DequeueDeviceForInit();
            }

            lock (_lockObject)
            {
                // The counter is kept from going below zero, so a response without a matching
                // telnet connection cannot leave it negative.
                if (_devicesCounter > 0)
                {
                    _devicesCounter--;
                }

                Dispatch.OnUiThread(() => DevicesForSwu.Add(device));
            }

            // Failed or invalid devices will never raise FinishInitialization, so the loading
            // check is run for them directly.
            if (afterError || !device.IsValid)
            {
                WaitForAllDevicesFinishInit(device);
            }
        }

        /// <summary>
        /// An IP already in DevicesForSwu is skipped and the queue advances. Otherwise the
        /// connection is counted in _devicesCounter until its SNMP response or a duplicate drop
        /// decrements it.
        /// </summary>
        private void ConnectViaTelnet(string ipAddress, string community, string snmpUserName, string snmpPassword)
        {
            if (DevicesForSwu.Any(swudevice => swudevice.IpAddress.Equals(ipAddress)))
            {
                if (_devicesForInit != null && _devicesForInit.Count > 0)
                {
                    DequeueDeviceForInit();
                }
                return; // device already exists
            }

            _devicesCounter++;

            var tas = new TelnetAuthentificationService(ipAddress, snmpUserName, snmpPassword);

            // The telnet response status is only logged; the SNMP phase starts whatever the status
            // is.
            tas.SendTelnetRequest((resp)=>
                {
                    ErrorLogger.addToLog(String.Format("telnet response {0}", resp.Status), "ConnectViaTelnet", LogLevel.Debug);
                    this.ConnectViaSNMP(ipAddress, community, snmpUserName, snmpPassword);
                }
                );
        }

        private void ConnectViaSNMP(string ipAddress, string community, string snmpUserName, string snmpPassword)
        {
            bool inProgress;
            // The check and the registration share one lock, so two concurrent calls for the same
            // IP cannot both register a result map.
            lock (_resultLockObject)
            {
                inProgress = _resultsDictionary.ContainsKey(ipAddress);
                if (!inProgress)
                {
                    this.RegisterDeviceToSnmpService(ipAddress);
                }
            }

            // The same IP is already being queried, so this request is dropped and the queue
            // advances.
            if (inProgress)
            {
                lock (_lockObject)
                {
                    if (_devicesCounter > 0)
                    {
                        _devicesCounter--;
                    }
                }

                DequeueDeviceForInit();
                return;
            }

            // Only an explicit V2 setting gives V2; every other setting starts with SNMPv3
            // auth-no-priv, and a V1 setting falls back to V2 after a failure in
            // DeviceProjectDetected.
            var snmpVersion = (_swuSettings.SwuSnmpVersion == GlobalConsts.SnmpMode.V2) ?
                GlobalConsts.SnmpMode.V2 : GlobalConsts.SnmpMode.V3AuthNoPriv;

            SendProjectRequest(GlobalConsts.eQueryStages.Stage5Project, ipAddress, community, snmpUserName, snmpPassword, snmpVersion);

            Dispatch.OnUiThread(() => IsAddDeviceEnabled = false);
        }

        /// <summary>
        /// Called once per device, either by its FinishInitialization event or directly after a
        /// failure. The handler is removed first so the same device does not trigger it again.
        /// </summary>
        private void WaitForAllDevicesFinishInit(IDeviceForSwu sender)
        {
            sender.FinishInitialization -= WaitForAllDevicesFinishInit;

            // Connections still waiting for a project response keep loading active.
            if (_devicesCounter > 0)
            {
                return;
            }

            if (DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().Any(a => !a.IsInitialized))
            {
                return;
            }

            Dispatch.OnUiThread(() => IsLoadingDevices = false);
        }

        private void DeregisterDeviceFromSnmpService(string ipAddress)
        {
            lock (_resultLockObject)
            {
                // The key check makes a second call for the same IP harmless, which happens on the
                // error path where CreateDeviceForSwu has already removed the map.
                if (_resultsDictionary.ContainsKey(ipAddress))
                {
                    _resultsDictionary.Remove(ipAddress);
                }

                _snmpService.ResultsDeRegistration(ipAddress, "0");
            }
        }

        private void RegisterDeviceToSnmpService(string ipAddress)
        {
            lock (_resultLockObject)
            {
                // The SNMP service fills this map with the returned variables, and
                // CreateDeviceForSwu later reads it. The callback goes through a weak delegate,
                // and only session "0" is registered.
                var resultsDictionary = new Dictionary<string, SNMPVariable>();
                _resultsDictionary.Add(ipAddress, resultsDictionary);

                _snmpService.ResultsRegistration(resultsDictionary, ipAddress, "0", WeakDelegate.From<object, MessageBaseEventArgs>(DeviceDataUpdated));
            }
        }

        /// <summary>
        /// Callback from the SNMP service for a registered IP; only the project stage is expected,
        /// and any other stage is logged and ignored.
        /// </summary>
        private void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            if (e == null)
            {
                ErrorLogger.addToLog("ERROR::DeviceDataUpdated - MessageBaseEventArgs is null", string.Empty, LogLevel.Error);
                return;
            }

            GlobalConsts.eQueryStages stage = e.QueryStage;

            switch (stage)
            {
                case GlobalConsts.eQueryStages.Stage5Project:
                    DeviceProjectDetected(e);
                    break;
                default:
                    ErrorLogger.addToLog(string.Format("ERROR::DeviceDataUpdated - Query stage not recognized ({0})",
                       e.QueryStage), string.Empty, LogLevel.Error);
                    break;
            }
        }

    }

    /// <summary>
    /// Holds the IP and credentials of one queued device until DequeueDeviceForInit hands them to
    /// ConnectViaTelnet; the values are set once in the constructor.
    /// </summary>
    internal class DeviceForInit
    {
        public string Ip { get; private set; }
        public string Community { get; private set; }
        public string User { get; private set; }
        public string Pswd { get; private set; }

        public DeviceForInit(string ipAddress, string community, string snmpUserName, string snmpPassword)
        {
            Ip = ipAddress;
            Community = community;
            User = snmpUserName;
            Pswd = snmpPassword;
        }
    }
}
