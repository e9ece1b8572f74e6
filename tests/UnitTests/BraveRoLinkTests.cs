using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BraveRo;
using BraveRo.Forms.HSS;
using SnmpUnit;
using WmuxBusinessLogic;
using WmuxCommonCS;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 025 BraveRo's forms that 011 opens on a 2000-series link (the HSS site tab of the site
    /// configuration, the link-quality control of the Ethernet service panel) under Mono and Xvfb,
    /// with their data from 019's business layer after a login against the SNMP unit stand-in
    /// (BusinessLogicTests.LoggedIn; Link is process-wide, hence the collection). The unit is the
    /// link's master, with an IDU on each side, Ethernet services and an RFP table.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class BraveRoLinkTests : IClassFixture<BraveRoLinkTests.MasterUnit>
    {
        private readonly BusinessLogicTests.LoggedIn _session;

        public BraveRoLinkTests(MasterUnit session)
        {
            _session = session;
            session.UseServices();
        }

        public sealed class MasterUnit : BusinessLogicTests.LoggedIn
        {
            public MasterUnit() : base(Seed)
            {
            }

            private static void Seed(UnitAgent unit)
            {
                unit.Set("winlink1000OduAirMstrSlv", "1");
                unit.Set("winlink1000OduAirHssRfpStr", string.Join(",", Enumerable.Repeat("0", 40)));
                unit.Set("winlink1000IduAdmProductType", "IDU_MC_16");
                unit.Set("winlink1000IduAdmHwRev", "1");
                unit.Set("winlink1000IduAdmSwRev", "2.1");
                unit.Set("winlink1000IduSrvEthAvailable", "2");
                unit.Set("winlink1000IduSrvEthThroughput", "87000000");
                // Rates 128..143 available; each leaves 10 Mbps more than the one below after its 1 Mbps trunk cost.
                for (int rate = 128; rate <= 143; rate++)
                {
                    unit.Set("winlink1000OduAirRatesAvail." + rate, "2");
                    unit.Set("winlink1000IduSrvRemainingRate." + rate, (10000000 * (rate - 126)).ToString());
                    unit.Set("winlink1000IduSrvTrunkCost." + rate, "1000000");
                }
            }
        }

        [Fact]
        public void LinkQualityControlShowsTheThroughputAndRatesOfTheLinkMonitor()
        {
            Assert.Null(_session.LoginError);
            // 011's Ethernet service panel feeds the control from the monitors once they hold rates.
            // Until both sites' trunk costs are read, a rate is counted with cost -1 (one bps more).
            Assert.True(Eventually(() => Link.LocalMonitor.RemaingRatesMaster != null && Link.RemoteMonitor.RemaingRatesMaster != null &&
                Link.LocalMonitor.RemaingRatesMaster.Last() == 169), "rates read with their trunk costs");
            var local = Link.LocalMonitor;
            Assert.Equal(87, local.CurrentEthThroughput);
            Assert.Equal(87, local.MaxPeriodicEthThroughput);

            using (var form = new Form())
            {
                var quality = new LinkQualityCtrl { Dock = DockStyle.Fill, MonitorEnabled = true };
                form.Controls.Add(quality);
                form.Show();
                quality.EthUpdatedData(GlobalConsts.eCommunityType.eLocal, local.MinPeriodicEthThroughput, local.MaxPeriodicEthThroughput,
                    local.CurrentEthThroughput, local.RemaingRatesMaster);
                quality.EthUpdatedData(GlobalConsts.eCommunityType.eRemote, Link.RemoteMonitor.MinPeriodicEthThroughput,
                    Link.RemoteMonitor.MaxPeriodicEthThroughput, Link.RemoteMonitor.CurrentEthThroughput, Link.RemoteMonitor.RemaingRatesMaster);

                Assert.Equal("87", quality.RadioView.Items[0].SubItems[1].Text);
                Assert.Equal("87", quality.RadioView.Items[0].SubItems[2].Text);
            }
        }

        [Fact]
        public void HssSiteTabShowsTheUnitsHssStateReadByTheBusinessLayer()
        {
            Assert.Null(_session.LoginError);
            _session.Unit.Set("winlink1000OduAirHssCurrentOpState", ((int)GlobalConsts.eHSSOperatingStates.Active).ToString());
            _session.Unit.Set("winlink1000OduAirHssDesiredOpState", ((int)GlobalConsts.eHSSOperatingStates.Active).ToString());
            _session.Unit.Set("winlink1000OduAirHssExtPulseStatus", ((int)GlobalConsts.eHSSExtPulsesDetectionStatus.Generating).ToString());
            // As 011's site configuration does when it opens: the config monitor reads the site's HSS values.
            Link.LinkManager.StartConfigMonitor(GlobalConsts.eCommunityType.LOC);
            using (var form = new Form())
            {
                try
                {
                    Assert.True(Eventually(() => Link.LocalSiteReflector.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Active
                        && Link.LocalDeviceReflector.HSSState.RFPTableList != null), "HSS state and RFP table read");
                    var tab = new HssSiteTabItemControl { Dock = DockStyle.Fill };
                    form.Controls.Add(tab);
                    form.Show();
                    tab.OduReflection = Link.LocalSiteReflector;
                    tab.ProductId = Link.LocalProductId;
                    tab.CommunityType = GlobalConsts.eCommunityType.LOC;
                    tab.CurrentSite = GlobalConsts.eSites.LOC;
                    tab.LoadHssSettings();
                    Application.DoEvents();

                    Assert.True(tab.IsHssAvailable);
                    Assert.True(((CheckBox)tab.Controls.Find("chkHSSEnabled", true).Single()).Checked);
                    Assert.Equal(GlobalConsts.eHSSOperatingStates.Active, ((ComboBox)tab.Controls.Find("cbxHSSOperStates", true).Single()).SelectedValue);
                    // The local site's sync status list: its pulses row shows the unit's pulse status.
                    var status = (ListView)tab.Controls.Find("HSSStatusList", true).Single();
                    Assert.Contains(status.Items.Cast<ListViewItem>(), row => row.SubItems.Count > 1 && row.SubItems[1].Text == "Generating");
                    Assert.False(tab.IsDirty);
                }
                finally
                {
                    Link.LinkManager.StopConfigMonitor(GlobalConsts.eCommunityType.LOC);
                }
            }
        }

        private static bool Eventually(Func<bool> condition)
        {
            for (int i = 0; i < 100; i++)
            {
                if (condition()) return true;
                Thread.Sleep(200);
            }
            return false;
        }
    }
}
