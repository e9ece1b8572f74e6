using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;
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
    }
}
