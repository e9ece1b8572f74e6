using System;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Threading;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxBusinessLogic;
using WmuxMVCInterfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The HSU-direct and sync units' dialogs and a stopped
    /// point-to-point link's unit, after a login as HsuSyncDataTests runs it (its fixture).
    /// </summary>
    [Collection("Caliburn IoC")]
    public class HsuLeftoversTests : IDisposable
    {
        private readonly HsuSyncDataTests _login = new HsuSyncDataTests();

        public void Dispose()
        {
            _login.Dispose();
        }

        /// <summary>The HSU-direct performance monitor (009 CpeDirectPerfMonitorManager): thresholds and the current record.</summary>
        [Fact]
        public void HsuDirectPerformanceDataAndThresholdsComeBack()
        {
            var record = new byte[53];
            record[3] = 42;
            _login.LogIn("oduHSUIntegratedAntenna", MibAttributes.PerfMonHighTrafficThreshKbps + "=2500",
                MibAttributes.PerfMonCurrent + ".101=0x" + BitConverter.ToString(record).Replace("-", string.Empty));
            Assert.True(LoginFlowTests.Eventually(() => _login._controller.CpeDataLayer.CpeDirect.Location == "Roof"), "HSU-direct device read");
            IPerfMonitorManager monitor = _login._controller.CpeDataLayer.GetPerfMonitorManager(_login._controller.CpeDataLayer.CpeDirect);
            monitor.Init();
            monitor.Interval = PmInterval.Current;

            var data = LoginFlowTests.Answer<ITableDataList<IPerformanceData>>(done => monitor.GetRawData(new ResultCallback<ITableDataList<IPerformanceData>>(done)));
            Assert.Equal("2500", monitor.Thresholds.TrafficThresh);
            Assert.Equal("42", Assert.Single(data.Responce).UAS);
        }

        /// <summary>The align antenna beams dialog (016 AlignAntennaBeamsViewModel) on the HSU: its poll, then the final report.</summary>
        [Fact]
        public void HsuDirectAlignmentDialogGetsTheMeasuringStatusAndTheFinalData()
        {
            _login.LogIn("oduHSUIntegratedAntenna", MibAttributes.AlignmentLastReportState + "=1", MibAttributes.AlignmentLastReportUpTput + "=12345678");
            Assert.True(LoginFlowTests.Eventually(() => _login._controller.CpeDataLayer.CpeDirect.Location == "Roof"), "HSU-direct device read");
            IDeviceBase hsu = _login._controller.CpeDataLayer.CpeDirect;

            var status = (IAlignmentPollingData)HsuSyncDataTests.Request(hsu, BLConsts.eMPBLInterrupts.iAlignmentMeasuringStatus).Responce.DataObject;
            Assert.Equal(AlignmentReportStates.Sucess, status.ReportStat);
            Assert.Equal(12.3, ((IAlignmentFinalData)HsuSyncDataTests.Request(hsu, BLConsts.eMPBLInterrupts.iAlignmentFinalData).Responce.DataObject).UplinkTput);
        }

        /// <summary>
        /// The HSU-direct main screen's Add Event (016 MainCpeDirectScreenViewModel) while the unit reports its GPS
        /// synchronized (one of the four synchronized states) and monitoring to file is on: the user event is refused.
        /// </summary>
        [Fact]
        public void HsuDirectUserEventIsRefusedWhileGpsIsSynchronized()
        {
            _login.LogIn("oduHSUIntegratedAntenna", MibAttributes.GpsState + "=" + (int)GpsStates.EXTERNAL_GPS_SYNCHRONIZED_GPS_U1);
            Assert.True(LoginFlowTests.Eventually(() => _login._controller.CpeDataLayer.CpeDirect.GeoInformation.GpsState == GpsStates.EXTERNAL_GPS_SYNCHRONIZED_GPS_U1), "GPS state read");
            BusinessLogicTests.Fake.Get(_login._settings).Values["MonitorToFile"] = true;
            var dialogs = new System.Collections.Generic.List<object>();
            var recorder = new VelmeVanTests.DialogRecorder(dialogs);
            Func<Type, string, object> services = Caliburn.Micro.IoC.GetInstance;
            Caliburn.Micro.IoC.GetInstance = (type, key) => type == typeof(Caliburn.Micro.IWindowManager) ? recorder : services(type, key);
            var screen = new PelveTro.Shell.ViewModels.MainCpeDirectScreenViewModel();
            LoginFlowTests.WithoutRunnerContext(() => ((Caliburn.Micro.IActivate)screen).Activate());

            screen.AddEventCommand.Execute(null);

            Assert.IsType<BraveRo.Dialogs.ViewModels.MessageBoxViewModel>(Assert.Single(dialogs));
        }

        /// <summary>
        /// The coordinates dialog (016 CoordinatesViewModel, as the system page opens it) on an HSU-direct unit and on a
        /// sync unit of a release before geo information (30.25): it loads, and OK with a new position closes it.
        /// </summary>
        [Theory]
        [InlineData("oduHSUIntegratedAntenna")]
        [InlineData("hssISU")]
        public void CoordinatesOfAUnitWithoutGeoInformationAreSaved(string product)
        {
            _login.LogIn(product, "MajorAgentVersion=30", "MinorAgentversion=25");
            Func<IDevice> device = () => _login._controller.DataLayer.LocalDevice ?? (IDevice)_login._controller.SyncDataLayer?.SyncDevice;
            Assert.True(LoginFlowTests.Eventually(() => device() != null && device().Support.AgentVersion == 3025), "the unit's release");
            IDevice unit = device();
            Assert.False(unit.Support.GeoInformationSupported);
            Type type = typeof(PelveTro.Dialogs.ViewModels.RadiusUserAuthenticationViewModel).Assembly.GetType("PelveTro.Dialogs.ViewModels.CoordinatesViewModel");
            var dialog = (Caliburn.Micro.Screen)Activator.CreateInstance(type, unit, false, null);
            var window = new Caliburn.Micro.Conductor<object>();
            window.ActivateItem(dialog);
            LoginFlowTests.WithoutRunnerContext(() => ToolsUpgradeJobsTests.Call(dialog, "OnViewLoaded", (object)null));

            type.GetProperty("Latitude").SetValue(dialog, "32.1");
            type.GetProperty("Longitude").SetValue(dialog, "34.8");
            ((System.Windows.Input.ICommand)type.GetProperty("OkCommand").GetValue(dialog)).Execute(null);

            Assert.Null(window.ActiveItem); // closed
            Assert.Equal(32.1, unit.GeoInformation.DeviceLatitude);
        }

        /// <summary>The sync unit's active alarms, as its diagnostics (009 ActiveAlarmsDiagnosticItem) ask them: the alarms' count, the interfaces, the alarms.</summary>
        [Fact]
        public void SyncUnitsActiveAlarmsComeBackWithTheirInterfaces()
        {
            _login.LogIn("hssISU", "InterfaceDescription.2=LAN2", "ActiveAlarmCounter.1=1", "ActiveAlarmText.1=Link down", "ActiveAlarmIfIndex.1=2", "ActiveAlarmSeverity.1=1");
            Assert.True(LoginFlowTests.Eventually(() => _login._controller.SyncDataLayer.SyncDevice.IpParams.SubnetMask != null), "sync device read");

            var alarms = (ITableDataList<IActiveAlarmItem>)HsuSyncDataTests.Request(_login._controller.SyncDataLayer.SyncDevice, BLConsts.eMPBLInterrupts.iMPBL_GetActiveAlarms).Responce.DataObject;
            Assert.Equal("LAN2", Assert.Single(alarms, a => a.Description == "Link down").Interface);
        }
    }
}
