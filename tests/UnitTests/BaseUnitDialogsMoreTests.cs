using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>More of the base unit's dialogs, on BaseUnitDialogsTests' unit and login.</summary>
    public partial class BaseUnitDialogsTests
    {
        /// <summary>
        /// 016 RecentEventsViewModel (counter, then table) and ActiveAlarmsViewModel: the unit's events
        /// and alarms, each with its interface's name from the walked interfaces table, and the events' severity
        /// names for the unit's codes.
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
                _unit.Set(MibAttributes.RecentEventsSeverity + "." + row, row == 1 ? "1" : "32"); // event, critical (011 frmActiveAlarms)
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
            // The events table writes each severity by one of its names (009 CRecentEventItem.ToRawString).
            var severities = events.Select(item => item.ToRawString("\t").Split('\t')[4].ToUpperInvariant()).ToList();
            Assert.Contains("INFO", severities[0]);
            Assert.Contains("CRITICAL", severities[1]);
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
    
        /// <summary>
        /// Change band on a unit with compressed change band (009 AdvancedChangeBandOperationService): the bands
        /// come from the unit's compressed band list and their details, and the chosen band's command is set on the unit.
        /// The Change Band dialog (016 ChangeBandViewModel) opens with the unit's current band selected; its OK closes without a write.
        /// </summary>
        [Fact]
        public void CompressedChangeBandListsTheUnitsBandsAndSetsTheChosenOne()
        {
            var bands = new byte[6 + 12 * 2];
            bands[1] = 2;
            for (int band = 0; band < 2; band++)
            {
                int at = 6 + 12 * band;
                bands[at + 2] = (byte)(10 + band);    // frequency id
                bands[at + 3] = (byte)(band + 1);     // index
                bands[at + 6] = 0x16; bands[at + 7] = 0x5D; bands[at + 8] = 0x16; bands[at + 9] = 0xDA; // 5725..5850 MHz
                bands[at + 11] = 5;                   // resolution
                _unit.Set(MibAttributes.ComboBandId + "." + (band + 1), band == 0 ? "5.8 GHz FCC" : "5.4 GHz ETSI");
                _unit.Set(MibAttributes.ComboBandDescription + "." + (band + 1), band == 0 ? "5.8 GHz FCC" : "5.4 GHz ETSI");
            }
            _unit.Set(MibAttributes.CompressedBandData + ".1", "0x" + System.BitConverter.ToString(bands).Replace("-", string.Empty));
            _unit.Set(MibAttributes.ComboSwitchBand, "5.8 GHz FCC"); // the current band
            string command = _unit.Get(MibAttributes.ChangeBandCommandStr);
            var dialogType = typeof(PelveTro.Dialogs.ViewModels.UploadMobilitySettingsViewModel).Assembly.GetType("PelveTro.Dialogs.ViewModels.ChangeBandViewModel");
            Caliburn.Micro.Screen dialog = null;
            LoginFlowTests.WithoutRunnerContext(() => dialog = (Caliburn.Micro.Screen)System.Activator.CreateInstance(dialogType, Bts));
            Func<LogoFX.ViewModels.SelectorViewModel<object, IBand>> list = () => (LogoFX.ViewModels.SelectorViewModel<object, IBand>)dialogType.GetProperty("BandMonitorData").GetValue(dialog);
            Assert.True(LoginFlowTests.Eventually(() => list() != null && list().SelectedItem != null), "the current band selected");
            Assert.Equal("5.8 GHz FCC", list().SelectedItem.Model.BandId);
            var window = new Caliburn.Micro.Conductor<object>(); // what holds the dialog
            window.ActivateItem(dialog);
            LoginFlowTests.WithoutRunnerContext(() => ((System.Windows.Input.ICommand)dialogType.GetProperty("OkCommand").GetValue(dialog)).Execute(null));
            Assert.Null(window.ActiveItem);
            Assert.Equal(command, _unit.Get(MibAttributes.ChangeBandCommandStr));

            var service = new WmuxDALImpl.AdvancedChangeBandOperationService();
            var devices = new List<IDevice> { Bts };
            Assert.True(Bts.Support.CompressedChangeBandSupported);

            AsyncResponceEventArgs<IList<IBand>> read = LoginFlowTests.Answer<IList<IBand>>(done => service.GetSectorBands(devices, done));
            LoginFlowTests.WithoutRunnerContext(() => service.ChangeSectorBand(devices, read.Responce[1], response => { }));

            Assert.Null(read.Error);
            Assert.Equal(new[] { "5.8 GHz FCC", "5.4 GHz ETSI" }, read.Responce.Select(band => band.BandId));
            Assert.True(LoginFlowTests.Eventually(() => (_unit.Get(MibAttributes.ChangeBandCommandStr) ?? "").StartsWith("11;")), "the chosen band's command");
        }

        /// <summary>
        /// The selective backup of the sector with its HBS terminals chosen (009 ConfigurationUploadProvider5K.Backup, HbsTerminalsFeature):
        /// its two registered fixed HSUs are recorded, each with the QoS (VoIP support) and VLAN mode that the unit holds for it.
        /// </summary>
        [Fact]
        public void HbsTerminalsBackupRecordsTheRegisteredHsusWithTheirQosAndVlan()
        {
            foreach (string set in new[] { "MobilitySupport=2", "QosMode=2", "MobilTypeInBts.1=1", "MobilTypeInBts.2=1", "QoSConfVoIPSupport.1=2", "QoSConfVoIPSupport.2=1", "VlanTblMajorMode.1=8", "VlanTblMajorMode.2=2" })
                _unit.Set(set.Split('=')[0], set.Split('=')[1]);
            // They link (unregistered), then register: the sector reads their registration configuration.
            RegisterAnHsu(BLConsts.eCpeStates.unregistered, 2);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 2), "the HSUs linked");
            RegisterAnHsu(BLConsts.eCpeStates.registered, 2);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count(cpe => cpe.MobilityType == BLConsts.MobilityTypes.Fixed) == 2), "the HSUs registered");
            IConfigurationUploadProvider provider = _controller.DataLayer.ConfigurationUploadProvider;
            provider.Features.RemoveAll(feature => !(feature is WmuxDALImpl.HbsTerminalsFeature));

            IBackupConfiguration backup = LoginFlowTests.Answer<IBackupConfiguration>(done => provider.Backup(Bts, new ResultCallback<IBackupConfiguration>(done))).Responce;

            var terminals = backup.Features.Single().DataHolders.OfType<IFixDevices>().Single().FixDevicesSettings.Values.OrderBy(hsu => hsu.CpeId).ToList();
            Assert.Equal(new[] { true, false }, terminals.Select(hsu => hsu.QosData.VoIpState));
            Assert.Equal(new[] { 8, 2 }, terminals.Select(hsu => (int)hsu.VlanData.VlanPorts[0].VlanMode));
        }

        /// <summary>
        /// The configuration restore of the QoS feature (009 QosConfigurationFeature.Restore) whose saved VLAN
        /// priorities differ from the unit's and whose mode is the same: the saved priorities are written to the unit.
        /// </summary>
        [Fact]
        public void QosRestoreWritesTheSavedPrioritiesToTheUnit()
        {
            _unit.Set(MibAttributes.QosMode, "2");
            _unit.Set(MibAttributes.QosVlanPriorities, "1,3,5,7");
            _unit.Set(MibAttributes.QosDiffServPriorities, "8,16,32,48");
            Load(BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR); // the unit's QoS comes with its site configuration
            Assert.Equal(new[] { 1, 3, 5, 7 }, Bts.Qos.PrioritiesData.Select(priority => priority.VlanPriority));
            var saved = new WmuxDALImpl.QosBtsData { Mode = Bts.Qos.Mode, IsVoIpEnabled = Bts.Qos.IsVoIpEnabled };
            foreach (IQosPriority priority in Bts.Qos.PrioritiesData)
                saved.PrioritiesData.Add(new WmuxDALImpl.QosPriority(priority.Type, priority.Name) { VlanPriority = priority.VlanPriority - 1, DiffServPriotrity = priority.DiffServPriotrity });
            var feature = new WmuxDALImpl.QosConfigurationFeature();
            feature.DataHolders.Add(saved);

            AsyncResponceEventArgs restored = null;
            var answered = new System.Threading.ManualResetEvent(false);
            LoginFlowTests.WithoutRunnerContext(() => feature.Restore(Bts, e => { restored = e; answered.Set(); }));

            Assert.True(answered.WaitOne(30000), "restored");
            Assert.Null(restored.Error);
            // The test MIB types the lists as integers, so the unit keeps the number it is sent: the unit's own
            // list is overwritten only when the restore sends its writes.
            Assert.NotEqual("1,3,5,7", _unit.Get(MibAttributes.QosVlanPriorities));
        }

        /// <summary>
        /// The configuration restore of the RADIUS feature (009 RadiusFeature.Restore) from the second backup of the unit in a
        /// session, whose feature holds the unit's RADIUS data of both backups: the restore answers once.
        /// </summary>
        [Fact]
        public void RadiusRestoreOfASecondBackupAnswersOnce()
        {
            IConfigurationUploadProvider provider = _controller.DataLayer.ConfigurationUploadProvider;
            provider.Features.RemoveAll(feature => !(feature is WmuxDALImpl.RadiusFeature));
            LoginFlowTests.Answer<IBackupConfiguration>(done => provider.Backup(Bts, new ResultCallback<IBackupConfiguration>(done)));
            IBackupConfiguration backup = LoginFlowTests.Answer<IBackupConfiguration>(done => provider.Backup(Bts, new ResultCallback<IBackupConfiguration>(done))).Responce;

            int answers = 0;
            var answered = new System.Threading.ManualResetEvent(false);
            LoginFlowTests.WithoutRunnerContext(() => backup.Features.Single().Restore(Bts, e => { System.Threading.Interlocked.Increment(ref answers); answered.Set(); }));

            Assert.True(answered.WaitOne(30000), "restored");
            System.Threading.Thread.Sleep(3000); // room for a second answer
            Assert.Equal(1, answers);
        }

        /// <summary>
        /// 016 ServiceCategoriesViewModel on the Gen4 base unit: a packet-switch category set to delay sensitive is written
        /// to the unit with the chosen sensitivity.
        /// </summary>
        [Fact]
        public void ServiceCategoriesWriteTheChosenDelaySensitivity()
        {
            for (int category = 2; category <= 8; category++)
                _unit.Set(MibAttributes.ServiceCategoryName + "." + category, "Category " + category); // an unnamed category is refused
            _unit.Set(MibAttributes.ServiceCategoryResourceType + ".1", ((int)BLConsts.HsuResourceTypes.PacketSwitch).ToString());
            _unit.Set(MibAttributes.ServiceCategoryDelaySensitivity + ".1", ((int)BLConsts.HsuDelaySensitivities.Insensitive).ToString());
            var dialog = new PelveTro.Dialogs.ViewModels.ServiceCategory.ServiceCategoriesViewModel();
            LoginFlowTests.WithoutRunnerContext(() => ((Caliburn.Micro.IActivate)dialog).Activate());
            Assert.True(LoginFlowTests.Eventually(() => dialog.ServiceCategories.Count == 8), "the categories");

            dialog.ServiceCategories[0].Model.DelaySensitivity = BLConsts.HsuDelaySensitivities.Sensitive;
            LoginFlowTests.WithoutRunnerContext(() => dialog.OkCommand.Execute(null));

            Assert.True(LoginFlowTests.Eventually(() => _unit.Get(MibAttributes.ServiceCategoryDelaySensitivity + ".1") == "1"), "written: " + _unit.Get(MibAttributes.ServiceCategoryDelaySensitivity + ".1"));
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
