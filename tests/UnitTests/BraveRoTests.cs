using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BraveRo;
using BraveRo.Components.TrapViewer;
using SnmpUnit;
using WmuxCommonCS;
using WmuxSnmpMng;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 025 BraveRo's WinForms jobs under Mono and Xvfb, against the SNMP unit stand-in (stubs/SnmpUnit,
    /// in-process on a free UDP port of 127.0.0.1): the trap viewer shows and pages the traps the unit
    /// sends, and a named message box gives a saved answer back without asking again (the box of
    /// CRegional/CQuickInstall). The link-quality control is in BraveRoLinkTests (fed through 019).
    /// </summary>
    public class BraveRoTests : IDisposable
    {
        private const string Prefix = "1.3.6.1.4.1.4458";
        private readonly UnitAgent _unit;

        public BraveRoTests()
        {
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt")
            });
            _unit.Start();
        }

        public void Dispose()
        {
            _unit.Dispose();
        }

        [Fact]
        public void TrapViewerPagesThroughTheTrapsTheUnitSends()
        {
            int trapPort = FreeUdpPort();
            // The trap catcher is one per process: what the suite's logins started is stopped, so the viewer opens its own.
            CTrapCatcherFromTrapService.GetInstance().ClearTrapCatcher();
            var adapter = Connect();
            try
            {
                using (var form = new Form())
                {
                    // The viewer opens its catcher from a BackgroundWorker, whose completion Mono's
                    // WindowsFormsSynchronizationContext posts through one control made on the process's first
                    // UI thread: when an earlier test's thread made it and has ended, the completion never runs.
                    TakeOverPosts();
                    var viewer = new ctlTrapsViewer(adapter, new CTrapCatcherManager(trapPort)) { Dock = DockStyle.Fill };
                    form.Controls.Add(viewer);
                    form.Show();
                    var grid = (DataGridView)viewer.Controls.Find("dataGridView1", true).Single();

                    // The viewer opens its trap catcher in the background: the trap service (not here,
                    // so it reports that in the log) and then its own listener on the trap port.
                    // The row (no trap service) comes before the listener binds the port, so both are awaited.
                    Assert.True(PumpUntil(() => grid.RowCount >= 1 && Bound(trapPort), 15000), "catcher opened");
                    int before = grid.RowCount;

                    const int traps = 250; // over two pages of 100 rows
                    for (int i = 1; i <= traps; i++)
                        _unit.SendTrap("trunkStateChanged", "127.0.0.1:" + trapPort, "v1", (int)GlobalConsts.eTrapType.major, "Trunk " + i + " is down");

                    Assert.True(PumpUntil(() => grid.RowCount == before + traps, 20000), "all traps listed: " + grid.RowCount);
                    // Rows of the third page come from the buffer through the paged model.
                    Assert.Equal("Trunk 230 is down", grid.Rows[before + 229].Cells[2].Value);
                    Assert.Equal("127.0.0.1", grid.Rows[before + 229].Cells[4].Value);
                    Assert.Equal("Trunk 1 is down", grid.Rows[before].Cells[2].Value);
                    Assert.Contains("Trunk 250 is down", viewer.RetrieveData(cancel => false));
                }
            }
            finally
            {
                adapter.Dispose();
            }
        }

        [Fact]
        public void NamedMessageBoxGivesItsSavedAnswerBackWithoutAsking()
        {
            string keyPath = "SOFTWARE\\BraveRoTests\\" + Guid.NewGuid().ToString("N");
            MessageBoxEx box = MessageBoxExManager.CreateMessageBox("Unicode Characters Detected");
            box.AddButton("Continue", DialogResult.OK);
            box.AddButton(DialogResult.Cancel);
            box.AllowSaveResponse = true;
            box.UseSavedResponse = true;
            box.RegistryKeyPath = keyPath;
            try
            {
                // The user ticks "don't ask again" and presses Continue.
                using (var timer = new System.Windows.Forms.Timer { Interval = 200 })
                {
                    timer.Tick += (s, e) =>
                    {
                        var dialog = Application.OpenForms.OfType<Form>().LastOrDefault(f => f.Modal);
                        if (dialog == null) return;
                        timer.Stop();
                        ((CheckBox)dialog.Controls.Find("chkSaveResponse", true).Single()).Checked = true;
                        ((Button)dialog.Controls.Find("btnOK", true).Single()).PerformClick();
                    };
                    timer.Start();
                    Assert.Equal(DialogResult.OK, box.Show());
                }
                Assert.True(box.SaveResponse);

                // Found again by name, it answers from the registry at once; reset, it asks again.
                Assert.Same(box, MessageBoxExManager.GetMessageBox("Unicode Characters Detected"));
                Assert.Equal(DialogResult.OK, MessageBoxExManager.GetMessageBox("Unicode Characters Detected").Show());
                MessageBoxExManager.ResetSavedResponse("Unicode Characters Detected");
                using (var key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyPath))
                    Assert.Null(key == null ? null : key.GetValue("Unicode Characters Detected"));
            }
            finally
            {
                MessageBoxExManager.DeleteAllMessageBoxes();
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(keyPath, false);
            }
        }

        [Fact]
        public void RadioListWithoutHighlightingLosesItsButtonsWhenCleared()
        {
            using (var form = new Form())
            {
                var list = new CListViewRadio { HighlightChecked = false };
                form.Controls.Add(list);
                list.Columns.Add("Band");
                list.Items.Add("5.8 GHz");
                list.Items.Add("4.9 GHz");
                Assert.True(list.AddRadioButtons());
                Assert.Equal(2, list.Controls.OfType<CRadioButton>().Count());

                list.clearListview(true);
                Assert.Empty(list.Controls.OfType<CRadioButton>());
            }
        }

        [Fact]
        public void RadioListEnabledAgainKeepsItsDisabledRowsButtonDisabled()
        {
            using (var form = new Form())
            {
                var list = new CListViewRadio();
                form.Controls.Add(list);
                list.Columns.Add("Band");
                list.Items.Add("5.8 GHz");
                list.Items.Add("4.9 GHz");
                Assert.True(list.AddRadioButtons());
                list.AddRowsForDisabling(1);

                list.Enabled = false;
                list.Enabled = true;
                Assert.True(list.GetEmbeddedControl(0, 0).Enabled);
                Assert.False(list.GetEmbeddedControl(0, 1).Enabled);
            }
        }

        [Fact]
        public void OutputFileWrittenAfterItIsClosedReportsFalse()
        {
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".txt");
            var output = new COutput();
            try
            {
                output.OpenFile(path, "Traps");
                Assert.True(output.WriteToFile("Trunk 1 is down"));
                output.CloseFile();
                Assert.False(output.WriteToFile("Trunk 2 is down"));
            }
            finally
            {
                output.Dispose();
                File.Delete(path);
            }
        }

        [Fact]
        public void VlanMembershipShowsEachVlanOnceWhenLoadedAgain()
        {
            var config = new WmuxBusinessLogic.CVlanMembershipConfig();
            config.FillVlanIds("00A064"); // VLANs 10 and 100
            using (var membership = new ctlVlanMembershipConfig())
            {
                // A new device message loads the same configuration again.
                membership.UpdateInternalData(config);
                membership.UpdateInternalData(config);

                var grid = (DataGridView)membership.Controls.Find("dataView", true).Single();
                Assert.Equal(new[] { "10", "100" }, grid.Rows.Cast<DataGridViewRow>().Select(row => (string)row.Cells[0].Value));
                Assert.False(membership.IsVlanDirty());
            }
        }

        /// <summary>The 012 adapter pointed at the unit, after the detection read a login starts with.</summary>
        private CBLCommunicationAdapter Connect()
        {
            var adapter = new CBLCommunicationAdapter(new SBLControllerParams
            {
                ODUIPENDPoint = new IPEndPoint(IPAddress.Loopback, _unit.Port),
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
            return adapter;
        }

        /// <summary>Mono's WindowsFormsSynchronizationContext posts through a control of this thread from now on
        /// (kept undisposed, as the one it replaces).</summary>
        private static void TakeOverPosts()
        {
            var invoker = new Control();
            invoker.CreateControl();
            typeof(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic | BindingFlags.Static)?.SetValue(null, invoker);
        }

        private static bool PumpUntil(Func<bool> condition, int timeoutMs)
        {
            var watch = Stopwatch.StartNew();
            while (!condition())
            {
                if (watch.ElapsedMilliseconds > timeoutMs) return false;
                Application.DoEvents();
                Thread.Sleep(20);
            }
            return true;
        }

        /// <summary>Whether a socket of this machine listens on the UDP port (Linux's socket table).</summary>
        private static bool Bound(int port)
        {
            return File.ReadAllText("/proc/net/udp").Contains("00000000:" + port.ToString("X4") + " ");
        }

        private static int FreeUdpPort()
        {
            using (var probe = new System.Net.Sockets.UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
                return ((IPEndPoint)probe.Client.LocalEndPoint).Port;
        }
    }
}
