using System;
using System.Linq;
using SnmpUnit;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxSnmpMng;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The sector screen's HSU list (016 SelectorPresenterViewModel over ISector.Cpes): the
    /// base unit reports two links in its monitor record, and the sector data layer polls each link's
    /// monitor row, not only row 0, so both registered HSUs come into its list.
    /// </summary>
    public partial class DataLayerSnmpTests
    {
        [Fact]
        public void SectorDataLayerListsTheUnitsTwoRegisteredHsus()
        {
            UnitAgent unit = Unit();
            unit.Set("MaxNumOfHSUs", "16"); // the unit's maximum; the seeded 0 would leave no link to poll
            string record = MonitorRecord(7, 5800);
            unit.Set("BtsMonitorComp", record.Substring(0, 46) + "02" + record.Substring(48)); // bytes 21..22: two links
            for (int link = 1; link <= 2; link++)
            {
                var row = new byte[62];
                row[0] = (byte)BLConsts.eCpeStates.registered;
                row[5] = (byte)(10 + link); // session id
                row[35] = (byte)link;       // HSU id
                unit.Set("LinksMonitorComp." + link, "0x" + BitConverter.ToString(row).Replace("-", string.Empty));
            }
            CBLCommunicationAdapter adapter = Login(unit, GlobalConsts.SubProjectTypes.PMP_ProjectType);
            var layer = new SectorDataLayer();
            Start(layer, adapter, "Sector");

            Until(() => layer.Cpes.Count == 2, "the two HSUs in the sector's list");
            Assert.Equal(new[] { "11", "12" }, layer.Cpes.Select(cpe => cpe.SessionId).OrderBy(id => id));
        }
    }
}
