using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BraveRo.Forms.HSS;
using WmuxBusinessLogic;
using WmuxCommonCS;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 025 BraveRo's HSS site tab (the one 011's 2000-series site configuration hosts) under Mono and
    /// Xvfb, with its data from 019's business layer after a login against the SNMP unit stand-in
    /// (BusinessLogicTests.LoggedIn; Link is process-wide, hence the collection).
    /// </summary>
    [Collection("Caliburn IoC")]
    public class BraveRoHssTests : IClassFixture<BusinessLogicTests.LoggedIn>
    {
        private readonly BusinessLogicTests.LoggedIn _session;

        public BraveRoHssTests(BusinessLogicTests.LoggedIn session)
        {
            _session = session;
            session.UseServices();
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
            // 019 reads no RFP table yet, so the tab reports that it could not load it: the box is answered.
            using (var answer = new System.Windows.Forms.Timer { Interval = 200 })
            using (var form = new Form())
            {
                try
                {
                    Assert.True(Eventually(() => Link.LocalSiteReflector.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Active), "HSS state read");
                    answer.Tick += (s, e) =>
                    {
                        foreach (var dialog in Application.OpenForms.OfType<Form>().Where(f => f != form).ToList())
                            dialog.Close();
                    };
                    answer.Start();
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
