using System.Collections.Generic;
using System.Linq;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>More of the base unit's dialogs (issue 24), on BaseUnitDialogsTests' unit and login.</summary>
    public partial class BaseUnitDialogsTests
    {
        /// <summary>
        /// 016 RecentEventsViewModel (counter, then table) and ActiveAlarmsViewModel: the unit's events
        /// and alarms, each with its interface's name from the walked interfaces table.
        /// </summary>
        [Fact]
        public void RecentEventsAndActiveAlarmsReturnTheUnitsRows()
        {
            _unit.Set(MibAttributes.InterfaceDescription + ".1", "LAN");
            _unit.Set(MibAttributes.RecentEventsCounter, "2");
            for (int row = 1; row <= 2; row++)
            {
                _unit.Set(MibAttributes.RecentEventsText + "." + row, "Event " + row);
                _unit.Set(MibAttributes.RecentEventsTime + "." + row, "100");
                _unit.Set(MibAttributes.RecentEventsSeverity + "." + row, "1");
                _unit.Set(MibAttributes.RecentEventsIfIndex + "." + row, "1");
                _unit.Set(MibAttributes.ActiveAlarmRoot + "." + row, row.ToString());
                _unit.Set(MibAttributes.ActiveAlarmCounter + "." + row, row.ToString());
                _unit.Set(MibAttributes.ActiveAlarmText + "." + row, "Alarm " + row);
                _unit.Set(MibAttributes.ActiveAlarmTimeT + "." + row, "100");
                _unit.Set(MibAttributes.ActiveAlarmIfIndex + "." + row, "1");
                _unit.Set(MibAttributes.ActiveAlarmSeverity + "." + row, "1");
            }

            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER));
            var events = ((IEnumerable<IRecentEventItem>)Load(BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE)).ToList();
            // The stand-in also holds each object's instance 0, which the walk reads as an empty alarm.
            var alarms = ((IEnumerable<IActiveAlarmItem>)Load(BLConsts.eMPBLInterrupts.DeviceGetActiveAlarms)).Where(item => item.Description != "").ToList();

            Assert.Equal(new[] { "Event 1", "Event 2" }, events.Select(item => item.Description));
            Assert.Equal("LAN", events[0].Interface);
            Assert.Equal(new[] { "Alarm 1", "Alarm 2" }, alarms.Select(item => item.Description));
            Assert.Equal("LAN", alarms[0].Interface);
        }

        /// <summary>
        /// 016 RestrictionTableViewModel's load (RESTRICTION_TABLE_INT) with two HSUs registered on the unit:
        /// their ports, the management port and the LAN port; igmpViewModel's (HsuConnectionTable_Get) the same.
        /// </summary>
        [Fact]
        public void RestrictionTableListsTheRegisteredHsusPorts()
        {
            var record = new byte[84];
            record[16] = 7;
            record[22] = 2; // two links
            _unit.Set("BtsMonitorComp", "0x" + System.BitConverter.ToString(record).Replace("-", string.Empty));
            for (int link = 1; link <= 2; link++)
            {
                var row = new byte[62];
                row[0] = (byte)BLConsts.eCpeStates.registered;
                row[5] = (byte)(10 + link); // session id
                row[35] = (byte)link;       // HSU id
                _unit.Set("LinksMonitorComp." + link, "0x" + System.BitConverter.ToString(row).Replace("-", string.Empty));
            }
            var table = new byte[66 * 9]; // a 9-byte record per port
            table[0] = 2;                 // port 1 (the first HSU) connected to port 2
            _unit.Set(MibAttributes.HbsBridgeEntireRestrictionTable, "0x" + System.BitConverter.ToString(table).Replace("-", string.Empty));
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 2), "the two HSUs");

            var ports = (IList<IPortConnections>)Load(BLConsts.eMPBLInterrupts.RESTRICTION_TABLE_INT);

            Assert.Equal(new[] { 1, 2, 65, 66 }, ports.Select(port => port.Index));
            Assert.Equal(new[] { false, true }, ports[0].Connections.Take(2));
            // The IGMP page reads the same table.
            Assert.Equal(4, ((IList<IPortConnections>)Load(BLConsts.eMPBLInterrupts.HsuConnectionTable_Get)).Count);
        }
    
        /// <summary>
        /// 016 CoordinatesViewModel's load (GeographicalCoordinatesMessage) returns the unit's location, and
        /// ConfigurationViewModel's uptime read before a backup or restore (GET_UP_TIME) comes back with the unit's uptime.
        /// </summary>
        [Fact]
        public void CoordinatesAndUptimeComeFromTheUnit()
        {
            _unit.Set(MibAttributes.GeoLocation, "32.5,34.75");
            _unit.Set(MibAttributes.HbsAzimuth, "120");

            var location = (IGeoInformation)Load(BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage);
            AsyncResponceEventArgs<IUIResponse> uptime = Request(Bts, BLConsts.eMPBLInterrupts.GET_UP_TIME);

            Assert.Equal(120, ((IBtsGeoInformation)location).Azimuth);
            Assert.Equal(32.5, location.DeviceLatitude);
            Assert.Equal(34.75, location.DeviceLongitude);
            Assert.Null(uptime.Error);
            Assert.False(string.IsNullOrEmpty(Bts.SystemParams.SysUpTime));
        }
    
        /// <summary>016 LicensesTableViewModel's load: the number of keys (readAllLicenseKeys), then the keys (licensesList).</summary>
        [Fact]
        public void LicencesTableListsTheUnitsKeys()
        {
            _unit.Set(MibAttributes.NumOfLicenses, "2");
            _unit.Set(MibAttributes.LicensesRowData + ".1", "Capacity-K1");
            _unit.Set(MibAttributes.LicensesRowData + ".2", "Band-K2");

            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.readAllLicenseKeys));
            var keys = (List<LicenseKeyRow>)Load(BLConsts.eMPBLInterrupts.licensesList);

            Assert.Equal(new[] { "Capacity:K1", "Band:K2" }, keys.Select(key => key.KeyType + ":" + key.Key));
        }
    }
}
