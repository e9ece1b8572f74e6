using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.ViewModels;
using PelveTro.Dialogs.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.AntennaAlignment;
using Xunit;

namespace UnitTests
{
    /// <summary>The rest of the base unit's dialogs, on BaseUnitDialogsTests' unit and login.</summary>
    public partial class BaseUnitDialogsTests
    {
        /// <summary>
        /// 016 AlignAntennaBeamsViewModel's final report (iAlignmentFinalData) on a registered HSU: the
        /// answer, read through the base unit under the HSU's session, reaches the HSU.
        /// </summary>
        [Fact]
        public void AlignmentFinalDataOfARegisteredHsuComesBack()
        {
            RegisterAnHsu();
            _unit.Set(MibAttributes.AlignmentLastReportDownTput, "12345678");
            _unit.Set(MibAttributes.GpsState, ((int)GpsStates.Acquired2D).ToString());
            _unit.Set(MibAttributes.GpsAltitude, "123.5");
            // The HSU's own monitor (its GPS stage) runs once its queries are built.
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 1 && _controller.Sector.Cpes[0].GeoInformation.DeviceAltitude == 123.5), "the HSU read");

            AsyncResponceEventArgs<IUIResponse> answer = Request(_controller.Sector.Cpes[0], BLConsts.eMPBLInterrupts.iAlignmentFinalData);

            Assert.Null(answer.Error);
            Assert.Equal(GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR, answer.Responce.ErrorStatus);
            Assert.Equal(12.3, ((IAlignmentFinalData)answer.Responce.DataObject).DownlinkTput);
        }
    
        /// <summary>
        /// The base unit's start-up reads (009 BtsCommon.UpdatePostAgentVersionValues): the hub information
        /// (wm_BpmpMpP2pGetHubInfo, the catalogue's init stage) and the link statistics (the counters stage)
        /// give the unit's product and name; a new HSU's link configuration (stMpToBtsDiffParams) its location.
        /// </summary>
        [Fact]
        public void TheBaseUnitsStartupReadsAndTheLinkConfigurationAreAnswered()
        {
            _unit.Set(MibAttributes.LinksConfigComp + ".1", "b,0A000101,HSU-7,Roof 7,S1234567,00A0B0C0D0E1,1,10,20");
            RegisterAnHsu();

            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 1 && _controller.Sector.Cpes[0].Location == "Roof 7"), "the HSU's link configuration");
            Assert.Equal("HBS 5200", Bts.Product.ProductName);
            Assert.Equal("HBS-3", Bts.Name);
        }

        /// <summary>
        /// With RADIUS authorization on, 009 CBtsManager reads the HSUs' advanced service categories at start-up
        /// (daServiceCategoriesAdvancedData, the catalogue's category init stage): names and filters.
        /// </summary>
        [Fact]
        public void WithRadiusAuthorizationTheHsusAdvancedCategoriesAreRead()
        {
            Assert.True(LoginFlowTests.Eventually(() => ((IBtsSector)Bts).HsuCategories.ServiceCategories.Count == 8), "the advanced categories");
            Assert.Equal("Gold", ((IBtsSector)Bts).HsuCategories.ServiceCategories[0].CategoryName);
        }

        /// <summary>
        /// 016 CoordinatesViewModel's load of a registered HSU through the base unit (CpeGeographicalCoordinatesMessageInBts,
        /// the HSU's id as index) is answered, and the sector's geo update (009 SectorDataLayer, FaGetCpeGeoLocationInBts)
        /// gives the HSU the location that the base unit holds for it, which the dialog shows.
        /// </summary>
        [Fact]
        public void TheBaseUnitsLocationOfAnHsuReachesTheCoordinatesDialog()
        {
            _unit.Set(MibAttributes.CpeGeoLocationInBts + ".1", "32.5,34.75");
            RegisterAnHsu();
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 1 && _controller.Sector.Cpes[0].IsInitialized), "the HSU");
            ICpeRemote hsu = _controller.Sector.Cpes[0];

            AsyncResponceEventArgs<IUIResponse> load = Request(Bts, BLConsts.eMPBLInterrupts.CpeGeographicalCoordinatesMessageInBts, hsu.CpeId);
            LoginFlowTests.Answer<bool>(done => ((WmuxDALImpl.SectorDataLayer)_controller.DataLayer).UpdateDeviceGeoInformation(hsu, new ResultCallback<bool>(done)));

            Assert.Null(load.Error);
            Assert.Equal(GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR, load.Responce.ErrorStatus);
            Assert.Equal(32.5, hsu.GeoInformation.DeviceLatitude);
        }

        /// <summary>
        /// 016 CoordinatesViewModel on the base unit: a latitude typed in degrees (with fractional seconds) keeps the
        /// south direction that the position had, so the dialog holds -32.51653, not 32.51653.
        /// </summary>
        [Fact]
        public void ALatitudeTypedInDegreesKeepsItsSouthDirection()
        {
            System.Type type = typeof(UploadMobilitySettingsViewModel).Assembly.GetType("PelveTro.Dialogs.ViewModels.CoordinatesViewModel");
            object dialog = null;
            LoginFlowTests.WithoutRunnerContext(() => dialog = System.Activator.CreateInstance(type, Bts, true, null));
            System.Action<string, object> set = (name, value) => type.GetProperty(name).SetValue(dialog, value);

            set("Latitude", "-32.5");
            set("IsDegrees", true);
            set("Latitude", "32 30 59.5");
            set("IsDegrees", false);

            Assert.False((bool)type.GetProperty("LatitudeNorthDirection").GetValue(dialog));
            Assert.Equal("-32.51653", type.GetProperty("Latitude").GetValue(dialog));
        }

        /// <summary>
        /// The sector's HSU actions (016 SelectorPresenterViewModel, the HSU grid's presenter) on the unit's states: a
        /// registered HSU offers Deregister and Update Service, and its Deregister dialog's command reaches the unit; an
        /// unregistered, aligned HSU offers Register; the registered HSU off link offers Replace.
        /// </summary>
        [Fact]
        public void TheSectorsHsuActionsFollowTheUnitsStatesAndDeregisterReachesTheUnit()
        {
            ICpeRemote registered = RegisteredAndUnregisteredAlignedHsus(out byte[] row);

            using (var presenter = new PelveTro.MainScreen.ViewModels.SelectorPresenterViewModel(_controller.Sector.Cpes))
            {
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model == registered);
                Assert.True(presenter.DeregisterCommand.CanExecute(null));
                Assert.True(presenter.UpdateServiceCommand.CanExecute(null));
                // The OK of the Deregister dialog (WPF) that DeregisterCommand opens (DeregisterWithSuspendDialogViewModel.ExecuteDeregistration).
                Bts.SetAttributeData(MibAttributes.ServiceCommandStr, new BLConsts.CpeOperationCmd { Operation = GlobalConsts.CpeOperation.UnRegister, CpeId = "1", MacAddress = registered.Product.MacAddress }.ToString());
                Assert.Null(LoginFlowTests.Answer<IUIResponse>(done => Bts.SetDataRequest(BLConsts.eMPBLInterrupts.SERVICE_CONTROL_CMD, new ResultCallback<IUIResponse>(done))).Error);
                Assert.Equal("3,3,1,0", _unit.Get(MibAttributes.ServiceCommandStr));

                presenter.SelectedItem = null;
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model != registered);
                Assert.True(presenter.RegisterCommand.CanExecute(null));

                // The registered HSU off link (its link byte linkOff): Replace.
                row[0] = (byte)BLConsts.eCpeStates.linkOff;
                row[5] = 11;
                row[35] = 1;
                _unit.Set("LinksMonitorComp.1", "0x" + System.BitConverter.ToString(row).Replace("-", string.Empty));
                Assert.True(LoginFlowTests.Eventually(() => registered.LinkState == BLConsts.eCpeStates.Disconnected), "the HSU off link");
                presenter.SelectedItem = null;
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model == registered);
                Assert.True(presenter.ReplaceCommand.CanExecute(null));
            }
        }

        /// <summary>
        /// The sector's Gen4 Register and Update Service (016 RegisterGen4CpeViewModel, as the presenter opens it): the
        /// unregistered, aligned HSU's registration writes the Gen4 registration command with the typed name and location,
        /// the registered HSU's change to Volume the resources command.
        /// </summary>
        [Fact]
        public void Gen4RegisterAndUpdateServiceWriteTheirCommands()
        {
            _unit.Set(MibAttributes.LinksConfigComp + ".1", "b,0A000101,HSU-7,Roof 7,S1234567,00A0B0C0D0E1,1,10,20");
            ICpeRemote registered = RegisteredAndUnregisteredAlignedHsus(out _);
            Assert.True(LoginFlowTests.Eventually(() => registered.Location == "Roof 7"), "the HSU's name and location");
            var dialogs = new List<object>();
            _services[typeof(IWindowManager)] = new VelmeVanTests.DialogRecorder(dialogs);
            using (var presenter = new PelveTro.MainScreen.ViewModels.SelectorPresenterViewModel(_controller.Sector.Cpes))
            {
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model != registered);
                presenter.RegisterCommand.Execute(null);
                var register = (RegisterGen4CpeViewModel)dialogs.Last();
                ((IActivate)register).Activate();
                register.CpeName = "HSU-9";
                register.Location = "Roof 9";
                register.DesiredResourceType = BLConsts.HsuResourceTypes.Volume;
                LoginFlowTests.WithoutRunnerContext(() => register.RegisterCommand.Execute(null));
                Assert.True(LoginFlowTests.Eventually(() => _unit.Get(MibAttributes.ServiceCommandStr).StartsWith("2,")), "registered: " + _unit.Get(MibAttributes.ServiceCommandStr));
                Assert.Contains(",HSU-9,Roof 9,", _unit.Get(MibAttributes.ServiceCommandStr));

                presenter.SelectedItem = null;
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model == registered);
                presenter.UpdateServiceCommand.Execute(null);
                var update = (RegisterGen4CpeViewModel)dialogs.Last();
                ((IActivate)update).Activate();
                update.DesiredResourceType = BLConsts.HsuResourceTypes.Volume;
                LoginFlowTests.WithoutRunnerContext(() => update.RegisterCommand.Execute(null));
                Assert.True(LoginFlowTests.Eventually(() => _unit.Get(MibAttributes.ServiceCommandStr).StartsWith("13,")), "updated: " + _unit.Get(MibAttributes.ServiceCommandStr));
            }
        }

        /// <summary>The base unit panel's Estimate Throughput (016 BtsViewModel) is offered on the unit in service.</summary>
        [Fact]
        public void EstimateThroughputIsOfferedOnTheBaseUnitInService()
        {
            Assert.True(new PelveTro.MainScreen.ViewModels.BtsViewModel((IBtsSector)Bts).EstimateThroughputCommand.CanExecute(null));
        }

        /// <summary>
        /// 016 RadiusUserAuthenticationViewModel on the base unit with RADIUS off: turning on only the ACL switch and
        /// pressing Apply writes the access-list mode as enabled.
        /// </summary>
        [Fact]
        public void TheRadiusDialogsAclSwitchIsWrittenOnApply()
        {
            _unit.Set(MibAttributes.TelnetProtocol, "1");
            _unit.Set(MibAttributes.UserAuthenticationRadiusMode, "1");
            _unit.Set(MibAttributes.AccessControlListMode, "1");
            _services[typeof(IWindowManager)] = new VelmeVanTests.DialogRecorder(new List<object>());
            var dialog = OpenRadiusDialog(Bts);
            Assert.False(dialog.AclEnabled);

            dialog.AclEnabled = true;
            LoginFlowTests.WithoutRunnerContext(() => dialog.ApplyCommand.Execute(null));

            Assert.True(LoginFlowTests.Eventually(() => _unit.Get(MibAttributes.AccessControlListMode) == "2"), "written: " + _unit.Get(MibAttributes.AccessControlListMode));
            Assert.Equal("1", _unit.Get(MibAttributes.UserAuthenticationRadiusMode));
        }

        /// <summary>Opens 016 RadiusUserAuthenticationViewModel on the unit in its window and waits until it shows the unit's settings.</summary>
        internal static RadiusUserAuthenticationViewModel OpenRadiusDialog(IDevice unit)
        {
            var dialog = new RadiusUserAuthenticationViewModel(unit, new PelveTro.PageDataHelper(unit));
            new Conductor<object>().ActivateItem(dialog); // the dialog's window
            bool loaded = false; // the load's last step shows the NAS identifier
            dialog.PropertyChanged += (sender, e) => loaded |= e.PropertyName == "NasIdentifier";
            // The view's load (Caliburn's ViewAware calls OnViewLoaded) reads the unit's settings.
            LoginFlowTests.WithoutRunnerContext(() => ToolsUpgradeJobsTests.Call(dialog, "OnViewLoaded", (object)null));
            Assert.True(LoginFlowTests.Eventually(() => loaded), "the unit's settings");
            return dialog;
        }

        /// <summary>
        /// The preferences' Change Password (016 ChangeUserPasswordViewModel) for the installer, with no registry key of
        /// the manager to read the stored password from: OK shows the current password as wrong, as the view reads it.
        /// </summary>
        [Fact]
        public void AnInstallersStoredPasswordThatCannotBeReadIsShownAsWrong()
        {
            _settings.CompanyName = "UnitTestCo" + System.Guid.NewGuid().ToString("N");
            _settings.ManagerName = "Test Manager";
            System.Type type = typeof(UploadMobilitySettingsViewModel).Assembly.GetType("PelveTro.Dialogs.ViewModels.ChangeUserPasswordViewModel");
            var dialog = (Screen)System.Activator.CreateInstance(type, GlobalConsts.eUserType.Installer);
            var shown = new List<string>();
            dialog.PropertyChanged += (sender, e) => { if (e.PropertyName == "CurrentPassword") shown.Add(((System.ComponentModel.IDataErrorInfo)dialog)["CurrentPassword"]); };
            foreach (string field in new[] { "CurrentPassword", "NewPassword", "ConfirmPassword" })
                type.GetProperty(field).SetValue(dialog, field == "CurrentPassword" ? "abcde" : "fghij");

            ((System.Windows.Input.ICommand)type.GetProperty("OkCommand").GetValue(dialog)).Execute(null);

            Assert.Equal(GlobalResource.genMsg_WmuxPaswordOld, shown.Last());
        }

        /// <summary>
        /// The sector's Register (016 RegisterGen4CpeViewModel, as the presenter opens it) on an unregistered HSU that
        /// still has the default name: the registered HSU's name is refused as a duplicate, a free name is taken.
        /// </summary>
        [Fact]
        public void RegisteringAnHsuWithTheDefaultNameRefusesAnotherHsusName()
        {
            _unit.Set(MibAttributes.LinksConfigComp + ".1", "b,0A000101,HSU-7,Roof 7,S1234567,00A0B0C0D0E1,1,10,20");
            _unit.Set(MibAttributes.LinksConfigComp + ".2", "c,0A000102,Name,Roof 8,S7654321,00A0B0C0D0E2,1,10,20");
            ICpeRemote registered = RegisteredAndUnregisteredAlignedHsus(out _);
            ICpeRemote unregistered = _controller.Sector.Cpes.Single(cpe => cpe != registered);
            Assert.True(LoginFlowTests.Eventually(() => registered.Name == "HSU-7" && unregistered.Name == "Name"), "the HSUs' names");
            var dialogs = new List<object>();
            _services[typeof(IWindowManager)] = new VelmeVanTests.DialogRecorder(dialogs);
            using (var presenter = new PelveTro.MainScreen.ViewModels.SelectorPresenterViewModel(_controller.Sector.Cpes))
            {
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(hsu => hsu.Model == unregistered);
                presenter.RegisterCommand.Execute(null);
                var register = (RegisterGen4CpeViewModel)dialogs.Last();
                register.Location = "Roof 9";
                register.ValidationEnabled = true;

                register.CpeName = "HSU-7";
                Assert.Equal("HSU Name should be unique.", register["CpeName"]);
                Assert.True(register.IsErrorOnPage);

                register.CpeName = "HSU-9";
                Assert.Equal(string.Empty, register["CpeName"]);
                Assert.False(register.IsErrorOnPage);
            }
        }

        /// <summary>
        /// The sector's Update Service (016 RegisterGen4CpeViewModel, as the presenter opens it) on a registered
        /// delay-sensitive Throughput HSU, on a base unit without link quality detection: moving it to Volume, not
        /// delay sensitive, sends the change and the HSU's parameters and closes the dialog.
        /// </summary>
        [Fact]
        public void UpdatingAnHsusServiceWithoutLinkQualityDetectionClosesTheDialog()
        {
            _unit.Set(MibAttributes.LinksConfigComp + ".1", "b,0A000101,HSU-7,Roof 7,S1234567,00A0B0C0D0E1,1,10,20");
            _unit.Set(MibAttributes.CpeNumberOfTs + ".1", "1");
            _unit.Set(MibAttributes.HsuNumOfResourcesDl + ".1", "20");
            _unit.Set(MibAttributes.HsuNumOfResourcesUl + ".1", "20");
            _unit.Set(MibAttributes.HsuResourceType + ".1", ((int)BLConsts.HsuResourceTypes.Throughput).ToString());
            _unit.Set(MibAttributes.HsuDelaySensitivity + ".1", ((int)BLConsts.HsuDelaySensitivities.Sensitive).ToString());
            // It links (unregistered), then registers: the sector reads its registration configuration.
            RegisterAnHsu(BLConsts.eCpeStates.unregistered);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 1), "the HSU linked");
            RegisterAnHsu();
            var record = new byte[84];
            record[16] = 7;
            record[22] = 1; // one link
            record[83] = 4; // best-effort HSUs available
            _unit.Set("BtsMonitorComp", "0x" + System.BitConverter.ToString(record).Replace("-", string.Empty));
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 1 && _controller.Sector.Cpes[0].Name == "HSU-7"
                && _controller.Sector.Cpes[0].HsuResourceType == BLConsts.HsuResourceTypes.Throughput && ((IBtsSector)Bts).MaxAvailableBeHsus == 4), "the HSU's service");
            ICpeRemote hsu = _controller.Sector.Cpes[0];
            Assert.False(((IBtsSector)Bts).Support.LinkQualityDetectionSupported);
            var dialogs = new List<object>();
            _services[typeof(IWindowManager)] = new VelmeVanTests.DialogRecorder(dialogs);
            using (var presenter = new PelveTro.MainScreen.ViewModels.SelectorPresenterViewModel(_controller.Sector.Cpes))
            {
                presenter.SelectedItem = presenter.Children.Cast<IObjectViewModel<IDevice>>().Single(item => item.Model == hsu);
                presenter.UpdateServiceCommand.Execute(null);
                var update = (RegisterGen4CpeViewModel)dialogs.Last();
                var window = new Conductor<object>(); // the dialog's window, shown
                ((IActivate)window).Activate();
                window.ActivateItem(update);
                // The view's load (Caliburn's ViewAware calls OnViewLoaded) takes the HSU's current values.
                LoginFlowTests.WithoutRunnerContext(() => ToolsUpgradeJobsTests.Call(update, "OnViewLoaded", (object)null));

                update.DesiredResourceType = BLConsts.HsuResourceTypes.Volume;
                update.DesiredSensitivityMode = BLConsts.HsuDelaySensitivities.NotSensitive;
                LoginFlowTests.WithoutRunnerContext(() => update.RegisterCommand.Execute(null));

                Assert.True(LoginFlowTests.Eventually(() => _unit.Get(MibAttributes.HsuDelaySensitivity + ".1") == ((int)BLConsts.HsuDelaySensitivities.NotSensitive).ToString()), "the HSU's parameters");
                Assert.True(LoginFlowTests.Eventually(() => window.ActiveItem == null), "the dialog closed");
            }
        }

        /// <summary>
        /// Without RADIUS authorization (with it, Authorization Now stands for Register), RegisterAnHsu's HSU and an
        /// unregistered, aligned one (its link row given back), with room for a best-effort HSU; the registered HSU.
        /// </summary>
        private ICpeRemote RegisteredAndUnregisteredAlignedHsus(out byte[] row)
        {
            _unit.Set("RadiusAuthorizationMode", "1");
            Assert.True(LoginFlowTests.Eventually(() => !((IBtsSector)Bts).Radius.AuthorizationEnabled), "authorization off");
            RegisterAnHsu();
            row = new byte[62];
            row[0] = (byte)BLConsts.eCpeStates.unregistered;
            row[5] = 12; // session id
            row[35] = 2; // HSU id
            row[61] = (byte)DeviceAlignmentStatuses.Finished; // aligned
            _unit.Set("LinksMonitorComp.2", "0x" + System.BitConverter.ToString(row).Replace("-", string.Empty));
            var record = new byte[84];
            record[16] = 7;
            record[22] = 2; // two links
            record[83] = 4; // best-effort HSUs available
            _unit.Set("BtsMonitorComp", "0x" + System.BitConverter.ToString(record).Replace("-", string.Empty));
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 2 && _controller.Sector.Cpes.Any(cpe => cpe.LinkState == BLConsts.eCpeStates.Unregistered)), "the two HSUs");
            return _controller.Sector.Cpes.Single(cpe => cpe.CpeId == 1);
        }

        /// <summary>One HSU (or HSUs 1 to hsus, in one monitor cycle) registered on the unit, under session 10 + its id, as in RestrictionTableListsTheRegisteredHsusPorts.</summary>
        private void RegisterAnHsu(BLConsts.eCpeStates state = BLConsts.eCpeStates.registered, int hsus = 1)
        {
            for (int hsu = 1; hsu <= hsus; hsu++)
            {
                var row = new byte[62];
                row[0] = (byte)state;
                row[5] = (byte)(10 + hsu); // session id
                row[35] = (byte)hsu; // HSU id
                _unit.Set("LinksMonitorComp." + hsu, "0x" + System.BitConverter.ToString(row).Replace("-", string.Empty));
            }
            var record = new byte[84];
            record[16] = 7;
            record[22] = (byte)hsus; // the links
            _unit.Set("BtsMonitorComp", "0x" + System.BitConverter.ToString(record).Replace("-", string.Empty));
        }
    }

    /// <summary>The point-to-point base unit's dialogs, and a sector base unit's of an older release, logged in as HsuSyncDataTests logs in.</summary>
    [Collection("Caliburn IoC")]
    public class BaseUnitPtpLeftoversTests : System.IDisposable
    {
        private readonly HsuSyncDataTests _login = new HsuSyncDataTests();

        public void Dispose() => _login.Dispose();

        /// <summary>
        /// 016 PtpQosConfigurationDialogViewModel's load (QOS_QUEUES_DATA) returns the HSU's and the base
        /// unit's QoS with the unit's mode; PtpServiceConfigurationViewModel's (PtP_Cnf) the configuration pages.
        /// </summary>
        [Fact]
        public void PtpQosAndServiceConfigurationLoadsReturnTheUnitsData()
        {
            // The detector reads the sub-project (point-to-point) of a base unit.
            _login.LogIn("oduHBSIntegratedAntenna", "ActualConnectMode=2", "SysName=HBS-1", "QosMode=2", "QosVlanPriorities=1,3,5,7", "QosDiffServPriorities=8,16,32,48");
            IBtsPtp bts = _login._controller.PtpDataLayer.Bts;
            // Its counters are read once its queries are built.
            Assert.True(LoginFlowTests.Eventually(() => bts.Name == "HBS-1"), "base unit's counters");

            var qos = (System.Collections.Generic.List<object>)HsuSyncDataTests.Request(bts, BLConsts.eMPBLInterrupts.QOS_QUEUES_DATA).Responce.DataObject;
            var pages = (System.Collections.IDictionary)HsuSyncDataTests.Request(bts, BLConsts.eMPBLInterrupts.PtP_Cnf).Responce.DataObject;

            Assert.Equal(GlobalConsts.eQoSMode.VLAN, ((IQosBtsData)qos[1]).Mode);
            Assert.IsAssignableFrom<IQosCpeData>(qos[0]);
            Assert.True(pages.Contains(BLConsts.eConfigPages.General));
        }

        /// <summary>
        /// 016 RadiusUserAuthenticationViewModel on a base unit of 4.2.80 (RADIUS user authentication without RADIUS over
        /// SNMP) with RADIUS on and Telnet off: turning RADIUS off and pressing Apply (its log-off question answered Yes)
        /// writes RADIUS off and leaves Telnet off, with no warning that enabling the feature enables Telnet.
        /// </summary>
        [Fact]
        public void TurningRadiusOffOnAnOlderBaseUnitLeavesTelnetOff()
        {
            _login.LogIn("oduHBSIntegratedAntenna", "MajorAgentVersion=31", "MinorAgentversion=55", "SysName=HBS-1");
            IDevice bts = _login._controller.DataLayer.LocalDevice;
            Assert.True(LoginFlowTests.Eventually(() => bts.Name == "HBS-1"), "base unit's counters");
            Assert.True(bts.Support.RadiusAuthenticationSupported && !bts.Support.RadiusSnmpAuthenticationSupported);
            _login._unit.Set(MibAttributes.TelnetProtocol, "2");
            _login._unit.Set(MibAttributes.UserAuthenticationRadiusMode, "2");
            HsuSyncDataTests.Request(bts, BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR); // the configuration dialog, whose management page opens this one
            var windows = new List<object>();
            System.Func<System.Type, string, object> services = IoC.GetInstance;
            IoC.GetInstance = (type, key) => type == typeof(IWindowManager) ? new ToolsUpgradeJobsTests.Answers(windows) : services(type, key);
            var dialog = BaseUnitDialogsTests.OpenRadiusDialog(bts);
            Assert.True(dialog.RadiusAuthenticationEnabled);

            dialog.RadiusAuthenticationEnabled = false;
            LoginFlowTests.WithoutRunnerContext(() => dialog.ApplyCommand.Execute(null));

            Assert.True(LoginFlowTests.Eventually(() => _login._unit.Get(MibAttributes.UserAuthenticationRadiusMode) == "1"), "written");
            Assert.Equal("2", _login._unit.Get(MibAttributes.TelnetProtocol));
            Assert.Equal(new[] { GlobalResource.ChangeRadiusWithLoginQuestion }, windows.OfType<BraveRo.Dialogs.ViewModels.MessageBoxViewModel>().Select(box => box.Message));
        }

        /// <summary>
        /// 016 RegisterCpePointToPointViewModel on a point-to-point HSU with an external antenna: the antenna type is
        /// written to the unit, and once the wait for the unit's resync is over the caller is told and the dialog closes.
        /// </summary>
        [Fact]
        public void PtpRegistrationWithAnExternalAntennaFinishesAfterTheWait()
        {
            _login.LogIn("oduHSUIntegratedAntenna", "ActualConnectMode=2", "AntennaConnectionType=" + (int)GlobalConsts.eAntennaConnectionType.externalConnector);
            Assert.True(LoginFlowTests.Eventually(() => _login._controller.PtpDataLayer.Cpe != null && _login._controller.PtpDataLayer.Cpe.Antenna.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.externalConnector), "the HSU's antenna");
            bool completed = false;
            var dialogType = typeof(RegisterGen4CpeViewModel).Assembly.GetType("PelveTro.Dialogs.ViewModels.PointToPoint.RegisterCpePointToPointViewModel");
            var dialog = (Screen)System.Activator.CreateInstance(dialogType, (System.Action)(() => completed = true));
            ((IActivate)dialog).Activate();
            dialogType.GetProperty("DeviceAntennaType").SetValue(dialog, GlobalConsts.eAntennaType.single);

            LoginFlowTests.WithoutRunnerContext(() => ((System.Windows.Input.ICommand)dialogType.GetProperty("RegisterCommand").GetValue(dialog)).Execute(null));

            Assert.True(LoginFlowTests.Eventually(() => completed), "the caller told");
            Assert.Equal(((int)GlobalConsts.eAntennaType.single).ToString(), _login._unit.Get(MibAttributes.AntennaType));
            Assert.False((bool)dialogType.GetProperty("IsAntennaTypeInProcess").GetValue(dialog));
        }

        /// <summary>
        /// The point-to-point base unit as the far end of an HSU's link (009 BtsPointToPoint): once the HSU's monitor
        /// reports the link up, it reads the remote's init data (PTP_RemoteInitData, the catalogue's remote init stage)
        /// and, while the configuration dialog's monitoring page is on, its current Tx power (BTSMonitor_MRC).
        /// </summary>
        [Fact]
        public void PtpBaseUnitWithItsLinkUpReadsTheRemotesInitDataAndTxPower()
        {
            // The HSU reports its link up and the far end's static data (location, address, mask, antenna, agent version, name).
            _login.LogIn("oduHSUIntegratedAntenna", "ActualConnectMode=2", "CpeLinkStateDirect=" + (int)BLConsts.eCpeStates.Up, "CpeRemoteStaticComp=Roof B,0A000102,FFFF0000,1,3315,HBS-9",
                "ProductId=1234", "CurrentTxPower=17", "LinksConfigComp.1=b,0A000101,HSU-7,Roof 7,S1234567,00A0B0C0D0E1,1,10,20");
            IBtsPtp bts = _login._controller.PtpDataLayer.Bts;
            Assert.True(LoginFlowTests.Eventually(() => bts.IsInitialized), "the remote's init data");
            Assert.Equal("1234", bts.Product.ProductId);

            bts.StartConfigMonitor(BLConsts.eConfigPages.Monitoring);
            Assert.True(LoginFlowTests.Eventually(() => bts.Antenna.CurrentTxPower == 17), "the remote's current Tx power");
        }
    }
}
