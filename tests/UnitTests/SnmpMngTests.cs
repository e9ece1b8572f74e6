/*
 * Tests the SNMP management layer against an in-process unit agent that answers from a compiled
 * MIB file. xUnit builds a new instance for each test and disposes it, so each test gets its own
 * agent on a system-chosen UDP port, seeded with a system name and one table value. Connect builds
 * the communication adapter and makes the first detection read that every other exchange follows.
 * Adapters take variables as name|index strings for reads and name|index|value strings for sets.
 * Trap tests open the catcher on a free port and always close it in finally.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using SnmpUnit;
using WmuxCommonCS;
using WmuxSnmpMng;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 012 WmuxSnmpMng against the SNMP unit stand-in (stubs/SnmpUnit, in-process on a free UDP port of
    /// 127.0.0.1, answering from the compiled MIB Files/Mib.txt): the adapter reads, walks a table and
    /// sets by MIB name, the Dart trap catcher raises a trap the unit sends, and an SNMP-bound
    /// text box shows the value read and writes its change back. One class: MIBServices and the trap
    /// catcher are singletons.
    /// </summary>
    public class SnmpMngTests : IDisposable
    {
        /// <summary>
        /// The OID prefix passed to both the adapter and the trap catcher.
        /// </summary>
        private const string Prefix = "1.3.6.1.4.1.4458";
        private readonly UnitAgent _unit;

        public SnmpMngTests()
        {
            // Port 0 lets the system choose the port, which is read back through Port. Rows = 3
            // gives every table three rows, so the walk below finds the indexes 1 to 3.
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Rows = 3
            });
            // These seeds are the values that the read, walk and text-box tests expect back.
            _unit.Set("sysName", "unit-one");
            _unit.Set("winlink1000OduAdmHostsPort.2", "1620");
            _unit.Start();
        }

        public void Dispose()
        {
            _unit.Dispose();
        }

        /// <summary>The adapter pointed at the unit, after the detection read of sysObjectID that a login
        /// (019 ProjectDetector) starts with; the manager's receive loop waits for that first exchange.</summary>
        private CBLCommunicationAdapter Connect(UnitAgent unit = null)
        {
            // One retry and one packet at a time keep the exchange strictly sequential. A read
            // with no answer then ends after a single retry.
            var adapter = new CBLCommunicationAdapter(new SBLControllerParams
            {
                ODUIPENDPoint = new IPEndPoint(IPAddress.Loopback, (unit ?? _unit).Port),
                ReadOnlyCommunity = "public",
                ReadWriteCommunity = "private",
                Prefix = Prefix,
                ShortInterval = 3000,
                BackgroundInterval = 3000,
                MaxNumberOfSNMPRetries = 1,
                NumberOfSimultaneousPackets = 1
            });
            SNMPVariables detected = null;
            Assert.Equal(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError, adapter.GetData(new List<string> { "sysObjectID|0" },
                GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref detected));
            // The detection read passes only if the agent's sysObjectID equals the OID that the
            // MIB gives for oduIntegratedAntenna.
            Assert.Equal(adapter.Mib.GetOID("oduIntegratedAntenna"), detected[0].Value);
            return adapter;
        }

        [Fact]
        public void AdapterReadsValuesAndATableByMibNameAndSetsAValue()
        {
            var adapter = Connect();
            try
            {
                SNMPVariables read = null;
                var status = adapter.GetData(new List<string> { "sysName|0", "winlink1000OduAdmHostsPort|2" },
                    GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref read);
                Assert.Equal(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError, status);
                Assert.Equal(2, read.Count);
                Assert.Equal("sysName=unit-one", read[0].Name + "=" + read[0].Value);
                Assert.Equal("winlink1000OduAdmHostsPort=1620", read[1].Name + "=" + read[1].Value);

                Dictionary<int, SNMPVariables> table = null;
                var walked = new ManualResetEvent(false);
                // The handler runs on the adapter's receive side. It copies the row map, keyed by
                // row index, before signalling, so the test thread reads its own dictionary.
                adapter.TableAsynchResponse += (s, e) => { table = new Dictionary<int, SNMPVariables>(e.MessageData); walked.Set(); };
                adapter.GetSubTreeAsynch(new SSNMPCommunication
                {
                    Variables = new List<string> { "winlink1000OduAdmHostsPort" },
                    CommunityType = GlobalConsts.eCommunityType.Local,
                    BLType = GlobalConsts.eBusinessLogicTypes.Other,
                    QueryStage = GlobalConsts.eQueryStages.PerformanceTableGet,
                    IsAsinc = true
                });
                Assert.True(walked.WaitOne(10000), "table walk answered");
                Assert.Equal(new[] { 1, 2, 3 }, table.Keys.OrderBy(k => k));
                // Row 2's first variable is the port seeded in the constructor.
                Assert.Equal("1620", table[2][0].Value);

                // The set uses the write community. The agent's own stored value is read back to
                // prove the write arrived.
                Assert.True(adapter.SetVariableOnTarget(GlobalConsts.eCommunityType.Local, "sysName|0|unit-two"));
                Assert.Equal("unit-two", _unit.Get("sysName"));
            }
            finally
            {
                adapter.Dispose();
            }
        }

        /// <summary>A read that waits for its unit still ends when another adapter is made meanwhile: each
        /// adapter waits on its own reply semaphore (it was static, and a new adapter replaced it).</summary>
        [Fact]
        public void WaitingReadEndsWhenAnotherAdapterIsMade()
        {
            CBLCommunicationAdapter first, second = null;
            // This agent is disposed when the using block ends, so the first adapter then points
            // at a port where nothing answers.
            using (var gone = new UnitAgent(new UnitOptions { Port = 0, MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt") }))
            {
                gone.Start();
                first = Connect(gone);
            }
            try
            {
                var read = System.Threading.Tasks.Task.Run(() =>
                {
                    SNMPVariables values = null;
                    return first.GetData(new List<string> { "sysName|0" }, GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref values);
                });
                // The pause lets the first read start waiting before the second adapter is made.
                Thread.Sleep(500);
                second = Connect();
                // 30 seconds bounds the wait. The read must end with NoResponse rather than hang.
                Assert.True(read.Wait(30000), "the first adapter's read ended");
                Assert.Equal(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoResponse, read.Result);
            }
            finally
            {
                first.Dispose();
                // second stays null if Connect failed, for example on one of its assertions.
                if (second != null)
                    second.Dispose();
            }
        }

        [Fact]
        public void TrapSentByTheUnitReachesTheTrapCatcherEvent()
        {
            int port = FreeUdpPort();
            var manager = new CTrapCatcherManager(port);
            var traps = new List<string>();
            var caught = new ManualResetEvent(false);
            // The handler may run on the catcher's thread, hence the lock on the list.
            manager.RecievedTrap += (message, severity, location, sender) =>
            {
                lock (traps) traps.Add(message + "|" + severity + "|" + sender);
                caught.Set();
            };
            try
            {
                // Opens the catcher on the port given to its constructor. It must return true
                // before the agent sends.
                Assert.True(manager.OpenDartSNMPCatcher("127.0.0.1", GlobalConsts.eProjectType.Unknown, Prefix));
                // Sends a v1 trap to the catcher's port with the major severity code and a text.
                _unit.SendTrap("trunkStateChanged", "127.0.0.1:" + port, "v1", (int)GlobalConsts.eTrapType.major, "Trunk 1 is down");
                Assert.True(caught.WaitOne(5000), "trap raised");
                // Exactly one trap may be raised. The severity arrives as the enum value, written
                // by its name here, and the sender is the agent's loopback address.
                Assert.Equal("Trunk 1 is down|" + GlobalConsts.eTrapType.major + "|127.0.0.1", traps.Single());
            }
            finally
            {
                manager.CloseSNMPCatcher();
            }
        }

        [Fact]
        public void TextBoxSnmpShowsTheValueReadAndWritesItsChangeBack()
        {
            var adapter = Connect();
            try
            {
                using (var form = new Form())
                {
                    var box = new TextBoxSNMP();
                    // VarName and VarIndex are set through their accessor methods. Together they
                    // give the name|index string used for the read.
                    box.set_VarName("sysName");
                    box.set_VarIndex("0");
                    form.Controls.Add(box);
                    // Showing the form creates the control so that text changes are processed as
                    // on a real screen.
                    form.Show();

                    SNMPVariables read = null;
                    adapter.GetData(new List<string> { box.get_VarName() + "|" + box.get_VarIndex() },
                        GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref read);
                    box.set_VarValue(read[0].Value);
                    // The dirty flag is cleared after the loaded value is put in, so only a later
                    // edit marks the box dirty.
                    box.IsDirty = false;
                    Application.DoEvents();
                    Assert.Equal("unit-one", box.Text);
                    Assert.False(box.IsDirty);

                    box.Text = "renamed-unit";
                    Assert.True(box.IsDirty);
                    Assert.True(adapter.SetVariableOnTarget(GlobalConsts.eCommunityType.Local,
                        box.get_VarName() + "|" + box.get_VarIndex() + "|" + box.get_VarValue()));
                    Assert.Equal("renamed-unit", _unit.Get("sysName"));
                }
            }
            finally
            {
                adapter.Dispose();
            }
        }

        /// <summary>A v2c notification is treated as the v1 trap it stands for (here, as the catcher is a singleton).</summary>
        [Fact]
        public void V2cTrapReachesRecievedTrap()
        {
            int port = FreeUdpPort();
            var manager = new CTrapCatcherManager(port);
            string caught = null;
            var raised = new ManualResetEvent(false);
            manager.RecievedTrap += (message, severity, location, sender) => { caught = message + "|" + severity + "|" + sender; raised.Set(); };
            try
            {
                Assert.True(manager.OpenDartSNMPCatcher("127.0.0.1", GlobalConsts.eProjectType.Unknown, Prefix));
                // Same path as the v1 test, but sent as a v2c notification with the Critical
                // severity code.
                _unit.SendTrap("trunkStateChanged", "127.0.0.1:" + port, "v2c", (int)GlobalConsts.eTrapType.Critical, "Trunk 2 is down");
                Assert.True(raised.WaitOne(5000), "trap raised");
                Assert.Equal("Trunk 2 is down|" + GlobalConsts.eTrapType.Critical + "|127.0.0.1", caught);
            }
            finally
            {
                manager.CloseSNMPCatcher();
            }
        }

        private static int FreeUdpPort()
        {
            // Binds loopback port 0, reads the port the system assigned and releases it, so the
            // catcher can bind it next.
            using (var probe = new System.Net.Sockets.UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
                return ((IPEndPoint)probe.Client.LocalEndPoint).Port;
        }
    }
}
