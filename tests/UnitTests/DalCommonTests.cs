/*
 * Tests the data access layer's shared engine against local in-process servers. Query helpers fill
 * a stage-to-attribute dictionary for a device type, a release mask and an optional capability
 * dictionary, and SupportBtsSwu turns agent versions or capability strings into those masks and
 * feature flags. Restore validation is checked by writing a backup description with ConstructXml,
 * reading its properties back and feeding them to Init before ValidateRestoreBasic and
 * ValidateRestore. The SNMP engine is driven through the communication adapter to a local
 * UnitAgent. The state machines are driven by events while a RealProxy records the service calls
 * they make. The telnet tests use a local UnitServer, both in-process and through the relay
 * executable. The static IoC.GetInstance is swapped to return null and restored in each test that
 * uses it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Xml.Linq;
using Caliburn.Micro;
using SnmpUnit;
using TelnetUnit;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Common;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxSnmpMng;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The query model keeps its device context in static fields (TypeQueryBase), so the tests
    /// that fill queries run alone, after the parallel ones.
    /// </summary>
    [CollectionDefinition("Query catalogue", DisableParallelization = true)]
    public class QueryCatalogueCollection
    {
    }

    /// <summary>
    /// 008 WmuxDALCommon (shared/parts/008.md §2): the SNMP query engine through 012's adapter
    /// against the SNMP unit stand-in (values, a table's rows, a set), the SNMP query catalogue and the feature
    /// masks by agent version behind it, the state machines of the upgrade, backup and restore
    /// engine, restore validation and its backup description, and the console
    /// telnet relay against the telnet unit stand-in.
    /// </summary>
    [Collection("Query catalogue")]
    public class DalCommonTests
    {
        // ---- the SNMP query catalogue ----

        [Fact]
        public void AgentStageHoldsTheAttributesOfTheDeviceTypeOnly()
        {
            // Each helper fills the dictionary it is given, keyed by stage, with each stage
            // mapping attribute names to attributes.
            var sector = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            new MpQueriesHelper().FillQueries(sector, MibDeviceTypes.BtsSector);
            var direct = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            new MpQueriesHelper().FillQueries(direct, MibDeviceTypes.CpeDirectSector);

            Dictionary<string, CMibAttribute> btsAgent = sector[GlobalConsts.eQueryStages.AGENT];
            Dictionary<string, CMibAttribute> cpeAgent = direct[GlobalConsts.eQueryStages.AGENT];
            // The sector and the direct CPE each get their own state attribute, and neither one
            // gets the other's.
            Assert.Contains(MibAttributes.BtsState, btsAgent.Keys);
            Assert.DoesNotContain(MibAttributes.CpeStateDirect, btsAgent.Keys);
            Assert.Contains(MibAttributes.CpeStateDirect, cpeAgent.Keys);
            Assert.DoesNotContain(MibAttributes.BtsState, cpeAgent.Keys);
            // The agent version attribute is present for the direct CPE.
            Assert.Contains(MibAttributes.MajorAgentVersion, cpeAgent.Keys);
            // Every attribute in the sector's agent stage is supported and activated.
            Assert.All(btsAgent.Values, a => Assert.True(a.Supported && a.Activated));
            // The device mask of each attribute includes the sector bit, which shows the filtering
            // by device type.
            Assert.All(btsAgent.Values, a => Assert.True((a.MibDeviceMask & MibDeviceTypes.BtsSector) != 0, a.Name));
            // A scalar is read at index "0".
            Assert.Equal(new[] { "0" }, btsAgent[MibAttributes.BtsState].Indices);
        }

        [Fact]
        public void DetectionStagesFollowTheDetectedKind()
        {
            var bts = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            // The same catalogue split by device type holds for the detection helper.
            new DetectionQueriesHelper().FillQueries(bts, MibDeviceTypes.Bts5K);
            var cpe = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            new DetectionQueriesHelper().FillQueries(cpe, MibDeviceTypes.Cpe);

            Assert.Contains(MibAttributes.BtsState, bts[GlobalConsts.eQueryStages.AGENT].Keys);
            Assert.DoesNotContain(MibAttributes.BtsState, cpe[GlobalConsts.eQueryStages.AGENT].Keys);
            Assert.Contains(MibAttributes.MinorAgentversion, cpe[GlobalConsts.eQueryStages.AGENT].Keys);
        }

        [Fact]
        public void RadiusStageFollowsTheReleaseWindowsOfTheAgentVersion()
        {
            // RADIUS login attributes: releases 4.2.80 up to 4.3.00, and again from 4.9.75.
            Assert.Equal(13, RadiusStage(ReleaseMask(31, 55)).Count);   // 4.2.80
            Assert.Null(RadiusStage(ReleaseMask(31, 65)));              // 4.6.00
            Assert.Null(RadiusStage(ReleaseMask(31, 90)));              // 4.9.35
            Dictionary<string, CMibAttribute> late = RadiusStage(ReleaseMask(33, 15)); // 4.9.75
            Assert.Equal(13, late.Count);
            // Every attribute in the late stage carries the same single-bit mask, bit 45.
            Assert.All(late.Values, a => Assert.Equal(1L << 45, a.SupportedMask));
            // The stage also holds an attribute read at two indices, "1" and "2", one variable for
            // each index.
            Assert.Equal(new[] { "1", "2" }, late.Values.Where(a => a.Indices.Count > 1).Select(a => a.Indices).First());
        }

        [Fact]
        public void DeviceCapabilityStringSwitchesAFeatureGatedStage()
        {
            // The release alone allows the RADIUS stage here, so any difference below comes from
            // the capability string.
            long mask = ReleaseMask(33, 15);
            // One character a capability, in SwFeature order: RADIUS authentication is the 41st.
            string on = new string('1', 48);
            // The length stays 48 with one '0' at the feature's position; if the enum value were
            // 40, the result would be 40 ones, a zero, then 7 ones.
            string off = on.Substring(0, (int)SwFeature.RadiusAuthentication) + "0" + on.Substring((int)SwFeature.RadiusAuthentication + 1);

            Assert.NotNull(RadiusStage(mask, Capabilities(on)));
            Assert.Null(RadiusStage(mask, Capabilities(off)));
            // A unit whose string is too short to name the capability is filtered by release only.
            Assert.NotNull(RadiusStage(mask, Capabilities("1111")));
        }

        [Fact]
        public void IndicesAndActivationOfAStageCanBeChanged()
        {
            var queries = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            var helper = new MpQueriesHelper();
            helper.FillQueries(queries, MibDeviceTypes.BtsSector);
            var names = new List<string> { MibAttributes.BtsState };

            // The helper keeps the dictionary that FillQueries filled, so these updates are seen
            // through queries. FillQueries must therefore run first.
            helper.UpdateIndexes(GlobalConsts.eQueryStages.AGENT, names, new List<string> { "3", "4" });
            helper.UpdateActivation(GlobalConsts.eQueryStages.AGENT, names, false);

            CMibAttribute state = queries[GlobalConsts.eQueryStages.AGENT][MibAttributes.BtsState];
            // The new indices replace the old "0" rather than being added to it.
            Assert.Equal(new[] { "3", "4" }, state.Indices);
            Assert.False(state.Activated);
        }

        [Fact]
        public void FeatureFlagsFollowTheAgentVersion()
        {
            var old = new SupportBtsSwu();
            // The major and minor overload returns true for a known release; SetSupportedFeatures
            // then fills the flags.
            Assert.True(old.UpdateSupportedFeatures(31, 90)); // 4.9.35
            Assert.True(old.SetSupportedFeatures());
            Assert.True(old.HttpsSupported);
            Assert.True(old.PointToPointSupported);
            Assert.False(old.CarrierDeviceDownloadSupported);
            Assert.False(old.FutureAgentVersion);

            var current = new SupportBtsSwu();
            // A single number gives the version as major times 100 plus minor, so 3315 stands for
            // 33 and 15.
            Assert.True(current.UpdateSupportedFeatures(3315)); // 4.9.75
            current.SetSupportedFeatures();
            Assert.True(current.CarrierDeviceDownloadSupported);
            Assert.True(current.RadiusSnmpAuthenticationSupported);
            // The stored agent version is that combined number.
            Assert.Equal(3315, current.AgentVersion);

            var future = new SupportBtsSwu();
            // An unknown later minor still succeeds and is flagged as a future version.
            Assert.True(future.UpdateSupportedFeatures(33, 99));
            Assert.True(future.FutureAgentVersion);
            // The stored number is 3325 rather than 3399, so a future version is recorded as that
            // value.
            Assert.Equal(3325, future.AgentVersion);

            var unknown = new SupportBtsSwu();
            // An older unknown release is refused.
            Assert.False(unknown.UpdateSupportedFeatures(30, 1));
        }

        private static long ReleaseMask(int major, int minor)
        {
            var support = new SupportBtsSwu();
            Assert.True(support.UpdateSupportedFeatures(major, minor));
            // The mask that the catalogue's release filtering reads.
            return support.SupportedMask;
        }

        private static Dictionary<SwFeature, SwFeatureLogic> Capabilities(string capabilityString)
        {
            var support = new SupportBtsSwu();
            // The string overload fills the capability dictionary, which is returned for the
            // catalogue's feature filtering.
            Assert.True(support.UpdateSupportedFeatures(capabilityString));
            return support.SwCapabilitiesFeatures;
        }

        private static Dictionary<string, CMibAttribute> RadiusStage(long releaseMask, Dictionary<SwFeature, SwFeatureLogic> features = null)
        {
            var queries = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            // Passing null for features supplies no capability dictionary to the catalogue.
            new MpQueriesHelper().FillQueries(queries, MibDeviceTypes.BtsSector, releaseMask, features);
            Dictionary<string, CMibAttribute> stage;
            // A stage that was not created is absent from the dictionary, and that gives null
            // here.
            return queries.TryGetValue(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION, out stage) ? stage : null;
        }

        // ---- restore validation and the backup description ----

        private static BackUpParameters Backup()
        {
            // These values reappear in the asserts; BackupVersion equals the service's own
            // constant, so the format check passes.
            return new BackUpParameters
            {
                ReleaseName = "4.9.75_123",
                ProjectType = GlobalConsts.eProjectType.Washington,
                MacAddress = "00:15:67:AA:BB:CC",
                ProductId = "HBS-5K",
                HwVersion = "3",
                RadioRevision = "2",
                CurrentBandId = "5.8",
                DeviceBandIds = "5.8,5.4,",
                BackupVersion = RestoreValidationService5K.BACKUP_VERSION.ToString(),
                AggregateCapacity = "250",
                ExtendedImageMode = GlobalConsts.ExtendedImageSupportModes.NotSupported
            };
        }

        private static Dictionary<string, string> WriteAndRead(BackUpParameters backup, bool result)
        {
            string path = Path.Combine(Path.GetTempPath(), "backup_" + Guid.NewGuid().ToString("N") + ".xml");
            try
            {
                // The result flag is written into the description; validation refuses a
                // description that was written with false.
                RestoreValidationService.ConstructXml(backup, path, result);
                // Each property element becomes a name-to-value entry; ToDictionary throws if a
                // name repeats.
                return XDocument.Load(path).Root.Elements("property")
                    .ToDictionary(p => (string)p.Attribute("name"), p => p.Value);
            }
            finally
            {
                // The file is deleted even when loading it fails.
                File.Delete(path);
            }
        }

        [Fact]
        public void BackupDescriptionHoldsTheUnitsValues()
        {
            Dictionary<string, string> properties = WriteAndRead(Backup(), true);

            // The description is marked as a backup.
            Assert.Equal("backup", properties["swu_type"]);
            Assert.Equal("4.9.75_123", properties["release"]);
            Assert.Equal("Washington", properties["project_type"]);
            // HwVersion "3" and RadioRevision "2" are joined with a dot.
            Assert.Equal("3.2", properties["hw_version"]);
            // The band list is written as given, including its trailing comma.
            Assert.Equal("5.8,5.4,", properties["band_ids"]);
            // The input mode is NotSupported, yet the description holds the integer of Standard.
            Assert.Equal(((int)GlobalConsts.ExtendedImageSupportModes.Standard).ToString(), properties["ExtenedImageMode"]);
            // No AES-256 property is written for this backup.
            Assert.False(properties.ContainsKey("aes_256_encryption"));
        }

        [Fact]
        public void SameUnitRestoresAndWarnsAboutTheRelease()
        {
            var service = new RestoreValidationService5K();
            service.Init(WriteAndRead(Backup(), true));
            string msg;
            bool continueValidate;

            // Same MAC address and a release newer than the backup's 4.9.75: the call returns true
            // but warns about restoring an older release and asks for no further validation.
            Assert.True(service.ValidateRestoreBasic("00:15:67:AA:BB:CC", "4.9.80_7", GlobalConsts.eProjectType.Washington,
                out msg, out continueValidate, false, GlobalConsts.ExtendedImageSupportModes.Standard));
            Assert.False(continueValidate);
            Assert.Equal(GlobalResource.PtMp_RestoreToOlderRelease_Warning, msg);

            var failed = new RestoreValidationService5K();
            // A description written with result false is reported as a corrupted restore file.
            failed.Init(WriteAndRead(Backup(), false));
            Assert.False(failed.ValidateRestoreBasic("00:15:67:AA:BB:CC", "4.9.75", GlobalConsts.eProjectType.Washington,
                out msg, out continueValidate, false, GlobalConsts.ExtendedImageSupportModes.Standard));
            Assert.Equal(GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted, msg);
        }

        [Fact]
        public void OtherUnitMustMatchProductHardwareAndBands()
        {
            var service = new RestoreValidationService5K();
            service.Init(WriteAndRead(Backup(), true));
            string msg;
            bool continueValidate;
            // A different MAC address passes the basic check but sets continueValidate, so
            // ValidateRestore must run next.
            Assert.True(service.ValidateRestoreBasic("00:15:67:11:22:33", "4.9.75", GlobalConsts.eProjectType.Washington,
                out msg, out continueValidate, true, GlobalConsts.ExtendedImageSupportModes.Standard));
            Assert.True(continueValidate);

            bool shouldExit;
            var matching = new RestoreParameters { ProductId = "HBS-5K", HwVersion = "3", RadioRevision = "2", DeviceBandIds = new List<string> { "5.4", "5.8" }, AggregateCapacity = "250" };
            // The unit's band list is in a different order but holds the same bands, which passes.
            Assert.True(service.ValidateRestore(matching, true, out msg, out shouldExit));

            var fewerBands = new RestoreParameters { ProductId = "HBS-5K", HwVersion = "3", RadioRevision = "2", DeviceBandIds = new List<string> { "5.8" }, AggregateCapacity = "250" };
            // A full restore (true) needs every band of the backup; the unit lacks 5.4.
            Assert.False(service.ValidateRestore(fewerBands, true, out msg, out shouldExit));
            Assert.Contains(GlobalResource.RestoreConfigurationErrorBandIds, msg);
            // A partial restore needs only the backup's current band.
            Assert.True(service.ValidateRestore(new RestoreParameters { ProductId = "HBS-5K", HwVersion = "3", RadioRevision = "2", DeviceBandIds = new List<string> { "5.8" }, AggregateCapacity = "250" }, false, out msg, out shouldExit));

            var otherProduct = new RestoreParameters { ProductId = "HSU-5K", HwVersion = "3", RadioRevision = "2", DeviceBandIds = new List<string> { "5.8", "5.4" }, AggregateCapacity = "250" };
            // A different product id fails even when the hardware and bands match.
            Assert.False(service.ValidateRestore(otherProduct, true, out msg, out shouldExit));
            Assert.StartsWith(GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong, msg);
        }

        [Fact]
        public void OtherUnitRefusesAnotherProjectOrANewerBackupFormat()
        {
            string msg;
            bool continueValidate;
            var otherProject = new RestoreValidationService5K();
            otherProject.Init(WriteAndRead(Backup(), true));
            // The project type is checked first for another unit: Lido against the backup's
            // Washington.
            Assert.False(otherProject.ValidateRestoreBasic("00:15:67:11:22:33", "4.9.75", GlobalConsts.eProjectType.Lido,
                out msg, out continueValidate, true, GlobalConsts.ExtendedImageSupportModes.Standard));
            Assert.Equal(GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong, msg);

            BackUpParameters newer = Backup();
            // "5" is a higher format than the service supports, so it is refused.
            newer.BackupVersion = "5";
            var service = new RestoreValidationService5K();
            service.Init(WriteAndRead(newer, true));
            Assert.False(service.ValidateRestoreBasic("00:15:67:11:22:33", "4.9.75", GlobalConsts.eProjectType.Washington,
                out msg, out continueValidate, true, GlobalConsts.ExtendedImageSupportModes.Standard));
            Assert.Equal(GlobalResource.genMsg_InvalidBackupVersion, msg);
        }

        // ---- the SNMP query engine against the SNMP unit stand-in (through 012's adapter) ----

        [Fact]
        public void QueryEngineReadsValuesAndATableAndSetsAValueOnTheUnit()
        {
            // IoC.GetInstance is static, so the previous delegate is saved and restored in
            // finally.
            Func<Type, string, object> previousGetInstance = IoC.GetInstance;
            IoC.GetInstance = (type, key) => null; // no runtime settings: the adapter's own endpoint and communities
            // Port 0 lets the system choose a free port, read back later from unit.Port. Rows 3
            // gives the table the rows 1 to 3 read below.
            var unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Rows = 3
            });
            // Values are seeded before Start; the table row at index 2 is given a known value.
            unit.Set("sysName", "unit-one");
            unit.Set("winlink1000OduAdmHostsPort.2", "1620");
            unit.Start();
            // The adapter talks to the unit on loopback with the communities "public" and
            // "private", which must match what the unit accepts.
            var adapter = new CBLCommunicationAdapter(new SBLControllerParams
            {
                ODUIPENDPoint = new IPEndPoint(IPAddress.Loopback, unit.Port),
                ReadOnlyCommunity = "public",
                ReadWriteCommunity = "private",
                Prefix = "1.3.6.1.4.1.4458",
                ShortInterval = 3000,
                BackgroundInterval = 3000,
                MaxNumberOfSNMPRetries = 1,
                NumberOfSimultaneousPackets = 1
            });
            // Starts as null so the finally block can skip StopWork if construction failed.
            CBLService service = null;
            try
            {
                // The detection read that a login starts with opens the manager's receive loop.
                SNMPVariables detected = null;
                // A direct read whose name and index are joined with "|"; it must succeed before
                // the service is built.
                Assert.Equal(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError, adapter.GetData(new List<string> { "sysObjectID|0" },
                    GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref detected));

                service = new CBLService(adapter);
                // The service fills this dictionary, keyed by attribute name plus index, such as
                // "sysName0".
                var results = new Dictionary<string, SNMPVariable>();
                var answered = new List<GlobalConsts.eQueryStages>();
                // Each Set releases one WaitOne. The three waits below run in order: values,
                // table, set.
                var answer = new AutoResetEvent(false);
                // The callbacks run on the engine's threads, so the shared list is locked.
                service.ResultsRegistration(results, "127.0.0.1", "0", (sender, e) => { lock (answered) answered.Add(e.QueryStage); answer.Set(); });
                service.UIResponseArrived += (sender, e) => { lock (answered) answered.Add(e.QueryStage); answer.Set(); };
                // The set's answer, which DeviceBase.SetDataRequest waits for.
                service.UISetResponseArrived += (sender, e) => { lock (answered) answered.Add(e.QueryStage); answer.Set(); };

                // A stage of values, queued and sent by the engine's timer.
                service.EnqueueQuery(new BLQueryMP(GlobalConsts.eQueryStages.AGENT, GlobalConsts.eCommunityType.Local,
                    new List<string> { BLMethods.GetAttribute("sysName", "0") }, "0"), GlobalConsts.eCommunityType.Local);
                // A ten-second limit keeps a lost answer from hanging the test.
                Assert.True(answer.WaitOne(10000), "values answered");
                Assert.Equal("unit-one", results["sysName0"].Value);

                // A table: its column read at the row indices, as the catalogue's attributes carry them
                // (DeviceBase.BuildVariablesList: one variable an index).
                var rows = new CMibAttribute(GlobalConsts.eQueryStages.AGENT, "winlink1000OduAdmHostsPort", new List<string> { "1", "2", "3" }, 1, MibDeviceTypes.BtsSector);
                // One variable is built for each row index of the column.
                service.EnqueueQuery(new BLQueryMP(GlobalConsts.eQueryStages.PostAgent, GlobalConsts.eCommunityType.Local,
                    rows.Indices.Select(index => BLMethods.GetAttribute(rows.Name, index)).ToList(), "0"), GlobalConsts.eCommunityType.Local);
                Assert.True(answer.WaitOne(10000), "table answered");
                // Row 2 holds the seeded value, and rows 1 and 3 also arrive as separate entries.
                Assert.Equal("1620", results["winlink1000OduAdmHostsPort2"].Value);
                Assert.Contains("winlink1000OduAdmHostsPort1", results.Keys);
                Assert.Contains("winlink1000OduAdmHostsPort3", results.Keys);

                // A value set, as DeviceBase.SetDataRequest builds it.
                service.SetObjData(new BLQueryMP(GlobalConsts.eQueryStages.eQUERY_SET, GlobalConsts.eCommunityType.Local,
                    new List<string> { BLMethods.BuildAttribute(new CObjItem("sysName", typeof(string), "unit-two", "0"), true) }, "0",
                    GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE));
                Assert.True(answer.WaitOne(10000), "set answered");
                // Reading the unit's own store proves the set reached the unit, not only that an
                // answer came back.
                Assert.Equal("unit-two", unit.Get("sysName"));
            }
            finally
            {
                // Teardown runs in reverse order of setup: stop the engine, close the adapter,
                // stop the unit, then restore the IoC delegate.
                if (service != null)
                    service.StopWork();
                adapter.Dispose();
                unit.Dispose();
                IoC.GetInstance = previousGetInstance;
            }
        }

        // ---- the upgrade, backup and restore state machines, driven by the services' events ----

        /// <summary>Records the steps that a state machine asks its service for.</summary>
        private class StepRecorder : RealProxy
        {
            /// <summary>
            /// The names of the service methods called, in call order.
            /// </summary>
            public readonly List<string> Steps = new List<string>();

            /// <summary>
            /// The proxy poses as the given service interface.
            /// </summary>
            public StepRecorder(Type service) : base(service)
            {
            }

            /// <summary>
            /// Every call on the transparent proxy comes here.
            /// </summary>
            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                Steps.Add(call.MethodName);
                // Returns null as the result with no out arguments, so a recorded method does
                // nothing else.
                return new ReturnMessage(null, null, 0, call.LogicalCallContext, call);
            }
        }

        private static List<string> Drive(PassiveStateMachine machine, StepRecorder recorder, params SwuUlcEventIds[] events)
        {
            foreach (SwuUlcEventIds e in events)
            {
                // Each event is sent and then executed before the next one, so the steps record
                // one event at a time.
                machine.Send((int)e);
                machine.Execute();
            }
            // The recorder's own list is returned, holding every step so far.
            return recorder.Steps;
        }

        [Fact]
        public void UpgradeWithBackupRunsEveryStepOfTheUnit()
        {
            // The transparent proxy is cast to the service interface and handed to the machine in
            // place of a real service.
            var recorder = new StepRecorder(typeof(ISwChangeService));
            var machine = new SwChangeStateMachine((ISwChangeService)recorder.GetTransparentProxy());

            // Eight events give eight steps: the first download event starts with a backup, and
            // the upgrade runs after the backup file has come back.
            Assert.Equal(new[] { "OnBackuping", "OnUploadingFile", "OnUploadingFinished", "DownloadingBackupFinished",
                                 "OnDownloadingFile", "OnValidatingFile", "OnUpgrading", "OnUpgradingFinished" },
                Drive(machine, recorder, SwuUlcEventIds.DownloadFile, SwuUlcEventIds.BACKUPING_SUCCEEDED, SwuUlcEventIds.TransferFinished,
                    SwuUlcEventIds.TaskDone, SwuUlcEventIds.UPGRADING_SUCCEEDED, SwuUlcEventIds.TransferFinished,
                    SwuUlcEventIds.ValidationFinished, SwuUlcEventIds.COMMAND_SENT));
        }

        [Fact]
        public void UpgradeSkipsTheTransferWhenTheUnitHoldsThePackage()
        {
            var recorder = new StepRecorder(typeof(ISwChangeService));
            var machine = new SwChangeStateMachine((ISwChangeService)recorder.GetTransparentProxy());

            // When the unit already holds the package, comparing is followed directly by upgrading
            // with no transfer; the Snmp event leads to the error step.
            Assert.Equal(new[] { "OnCheckingFile", "OnComparingPackage", "OnUpgrading", "OnErrorOccured" },
                Drive(machine, recorder, SwuUlcEventIds.Prepare, SwuUlcEventIds.ValidationFinished, SwuUlcEventIds.SamePackage,
                    SwuUlcEventIds.Snmp));
        }

        [Fact]
        public void RestoreValidatesSendsAndRestoresTheFile()
        {
            var recorder = new StepRecorder(typeof(IRestoreService));
            var machine = new RestoreStateMachine((IRestoreService)recorder.GetTransparentProxy());

            // Metadata is read twice, once from the unit's file and again after the new file is
            // sent and validated, before restoring.
            Assert.Equal(new[] { "OnCheckingFile", "OnGettingMetadata", "OnDeletingFile", "OnDownloadingFile", "OnValidatingFile",
                                 "OnGettingMetadata", "OnRestoring", "OnRestoringFinished" },
                Drive(machine, recorder, SwuUlcEventIds.DownloadMetadataFile, SwuUlcEventIds.FileValidated, SwuUlcEventIds.Restore,
                    SwuUlcEventIds.UPGRADING_SUCCEEDED, SwuUlcEventIds.TransferingFinished, SwuUlcEventIds.FileValidated,
                    SwuUlcEventIds.Select, SwuUlcEventIds.COMMAND_SENT));
        }

        [Fact]
        public void DuoRestoreReadsMetadataAgainAfterTheTransfer()
        {
            var recorder = new StepRecorder(typeof(IRestoreService));
            var machine = new RestoreStateMachineDuo((IRestoreService)recorder.GetTransparentProxy());

            // The duo machine starts with a metadata read and deletes through OnDeletingFileExt
            // before the transfer.
            Assert.Equal(new[] { "OnGettingMetadata", "OnDeletingFileExt", "OnDownloadingFile", "OnGettingMetadata", "OnRestoring" },
                Drive(machine, recorder, SwuUlcEventIds.GetMetadata, SwuUlcEventIds.Restore, SwuUlcEventIds.UPGRADING_SUCCEEDED,
                    SwuUlcEventIds.TransferingFinished, SwuUlcEventIds.Select));
        }

        // ---- the software-upgrade provider ----

        /// <summary>013's upgrade controller picks the VxWorks-to-Linux run by VersionGreatOrEqual(package, 4.9.34).</summary>
        [Fact]
        public void ReleasesCompareByTheFirstNumberThatDiffers()
        {
            // With three-part versions, 5.0.10 counts as greater than or equal to 4.9.34 because
            // the first part decides.
            Assert.True(BLMethods.VersionGreatOrEqual(new VersionNumber(5, 0, 10), new VersionNumber(4, 9, 34)));
            Assert.True(BLMethods.VersionLessOrEqual(new VersionNumber(4, 9, 34), new VersionNumber(5, 0, 10)));
        }

        /// <summary>The upgrade window opens with no units (RADIUS mode, 019 CBLController); loading must end.</summary>
        [Fact]
        public void RadiusProviderEndsLoadingWhenNoUnitIsListed()
        {
            Func<Type, string, object> previousGetInstance = IoC.GetInstance;
            // Every IoC request gets null while the provider runs.
            IoC.GetInstance = (type, key) => null;
            try
            {
                var provider = new SoftwareUpgradeProviderRadius(null);
                // An empty list of units must still finish loading rather than wait for units that
                // never come.
                provider.InitDevicesForSwu(new List<BLConsts.IpCommunityPair>());
                Assert.False(provider.IsLoadingDevices);
            }
            finally
            {
                IoC.GetInstance = previousGetInstance;
            }
        }

        // ---- the console telnet relay ----

        [Fact]
        public void TelnetConnectionLogsIntoTheUnit()
        {
            // Port 0 picks a free port; the server checks the given password.
            using (var unit = new UnitServer(0, UnitServer.DefaultPassword))
            {
                unit.Start();
                using (var telnet = new TelnetConnection("127.0.0.1", unit.Port))
                {
                    // Login waits up to 5000 ms and returns the greeting, which ends with the ">"
                    // prompt.
                    string greeting = telnet.Login(UnitServer.User, UnitServer.DefaultPassword, 5000);
                    Assert.EndsWith(">", greeting.TrimEnd());
                    telnet.WriteLine("getattr 36864, 803");
                    // The reply can arrive over two reads, so both are joined before the check.
                    Assert.Contains("The value in dec is: 40", telnet.Read() + telnet.Read());
                }
            }
        }

        [Fact]
        public void RelayPassesConsoleLinesToTheUnitUntilExit()
        {
            using (var unit = new UnitServer(0, UnitServer.DefaultPassword))
            {
                unit.Start();
                string output;
                // The input holds one command line, then "exit", which ends the relay.
                int exitCode = RunRelay(new[] { "127.0.0.1", unit.Port.ToString(), UnitServer.User, UnitServer.DefaultPassword },
                    "getattr 36864, 679\nexit\n", out output);

                // A clean exit returns 0, and the output shows the welcome text, the reply and the
                // disconnect line.
                Assert.Equal(0, exitCode);
                Assert.Contains("Welcome", output);
                Assert.Contains("The value in dec is: 5800", output);
                Assert.Contains("***DISCONNECTED", output);
            }
        }

        [Fact]
        public void RelayStopsWhenTheUnitRefusesTheLogin()
        {
            using (var unit = new UnitServer(0, UnitServer.DefaultPassword))
            {
                unit.Start();
                string output;
                // A wrong password must end the relay before any disconnect line.
                int exitCode = RunRelay(new[] { "127.0.0.1", unit.Port.ToString(), UnitServer.User, "wrong" }, "exit\n", out output);

                // A refused login gives a nonzero exit code.
                Assert.NotEqual(0, exitCode);
                Assert.Contains("Login incorrect", output);
                Assert.DoesNotContain("***DISCONNECTED", output);
            }
        }

        /// <summary>Runs TelnetRelay.exe (beside the tests) with the console input given; returns its exit code.</summary>
        private static int RunRelay(string[] args, string input, out string output)
        {
            // The executable is expected in the test output folder.
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TelnetRelay.exe");
            // Under Mono the executable is started through the mono command with its path as the
            // first argument.
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Each argument is wrapped in double quotes.
            string arguments = string.Join(" ", args.Select(a => "\"" + a + "\""));
            var start = new ProcessStartInfo(mono ? "mono" : exe, (mono ? "\"" + exe + "\" " : "") + arguments)
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            };
            using (Process relay = Process.Start(start))
            {
                // Both streams are read in the background before input is written, so a full
                // output pipe cannot block the relay.
                var stdout = relay.StandardOutput.ReadToEndAsync();
                var stderr = relay.StandardError.ReadToEndAsync();
                relay.StandardInput.Write(input);
                // Closing the input gives the relay end-of-file after the given lines.
                relay.StandardInput.Close();
                // Thirty seconds at most; a relay that never ends fails the test.
                Assert.True(relay.WaitForExit(30000), "relay did not end");
                // Result waits for both reads to finish; standard output comes first, then
                // standard error, not interleaved.
                output = stdout.Result + stderr.Result;
                return relay.ExitCode;
            }
        }
    }
}
