using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Reflection.Metadata;
using System.Reflection.PortableExecutable;
using BraveRo.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;
using LogoFX.ViewModels;
using BraveRo.Helpers;
using System.Threading;
using BraneRex;
using BrireNor;
using BrireNor.Backup.ViewModels;
using BrireNor.Helpers;
using BrireNor.Shell.ViewModels;
using BrireNor.UpgradeTools;
using BrireNor.WinForm;
using Caliburn.Micro;
using ICSharpCode.SharpZipLib.Zip;
using RW_ToolsDALImpl;
using RW_ToolsDALImpl.Services;
using SnmpUnit;
using WmuxCommonCS;
using WmuxCommonCS.Modules.Classes;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.SwuAPI;
using WmuxDALIntefaces.RW_Tools;
using WmuxDALIntefaces.SwuAPI;
using Xunit;
using ZalmeRio.Ftps;

namespace UnitTests
{
    /// <summary>
    /// The tools program's settings, scheduled backup and upgrade device list under the
    /// tools host (no IRuntimeSettings registered), against the SNMP unit stand-in on 127.0.0.1:161
    /// and 003's FTPS server on port 21 (the unit's flash disk); the upgrade's package copy; the build
    /// output the tools and the field alignment start programs from.
    /// </summary>
    [Collection("Upgrade tools")]
    public class ToolsUpgradeJobsTests : IDisposable
    {
        private const string Loopback = "127.0.0.1";
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "ToolsJobs_" + Guid.NewGuid().ToString("N"));
        private readonly Func<Type, string, object> _previousIoC = IoC.GetInstance;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        private FtpsServerWrapper _ftps;
        private UnitAgent _unit;

        public ToolsUpgradeJobsTests()
        {
            Directory.CreateDirectory(_dir);
            _services[typeof(IServiceLocator)] = new ServiceLocatorTools();
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
            _services[typeof(IToolAccess)] = new ToolsAccessController();
        }

        public void Dispose()
        {
            SysLogger.StopSysLogger();
            _unit?.Dispose();
            _ftps?.StopServer();
            IoC.GetInstance = _previousIoC;
            File.Delete(GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup");
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Syslog preferences saved by one settings object are read by the next start's; its
        /// scheduled backup over an answering and a silent unit ends, and the lines the tools' shell
        /// sends around it reach the syslog listener.
        /// </summary>
        [Fact]
        public void ScheduledBackupWithSavedSyslogEndsOverASilentUnit()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var lines = new List<string>();
            listener.BeginAcceptTcpClient(r =>
            {
                using (var reader = new StreamReader(listener.EndAcceptTcpClient(r).GetStream()))
                    for (string line; (line = reader.ReadLine()) != null;)
                        lock (lines) lines.Add(line);
            }, null);
            string file = Path.Combine(_dir, "RuntimeSettings.json");
            var saved = new RuntimeSettingsSnmpc { BulkBakupFolder = Path.Combine(_dir, "backups"), SwuBackupFolderPath = Path.Combine(_dir, "backups") };
            saved.PeriodicLoggingSettings.XmlOutputFolder = Path.Combine(_dir, "xml");
            saved.SyslogSettings.EnableSyslogging = true;
            saved.SyslogSettings.Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            saved.Save(file);
            var settings = new RuntimeSettingsSnmpc();
            settings.Load(file);
            UseSettings(settings);
            StartUnit("oduHSUIntegratedAntenna");
            StartFlashDisk();
            WriteBackupJob(Loopback, "127.0.0.2");
            var finished = new ManualResetEvent(false);
            var manager = IoC.Get<IToolAccess>().ScheduledBackupManager;
            manager.OnTaskFinished += () =>
            {
                SysLogger.Log("Finished logging process", GlobalConsts.SysLogLevel.INFORMATIONAL, GlobalConsts.SysLogFacility.LOCAL_USE_1);
                finished.Set();
            };

            manager.StartProcess();
            SysLogger.Log("Start logging process", GlobalConsts.SysLogLevel.INFORMATIONAL, GlobalConsts.SysLogFacility.LOCAL_USE_1);

            Assert.True(finished.WaitOne(TimeSpan.FromSeconds(120)), "backup finished");
            manager.Cleanup();
            Assert.Single(Directory.GetFiles(settings.BulkBakupFolder, "127.0.0.1_*.backup"));
            WaitFor(() => { lock (lines) return lines.Count == 2; });
            Assert.EndsWith("Start logging process", lines[0]);
            Assert.EndsWith("Finished logging process", lines[1]);
            listener.Stop();
        }

        /// <summary>Under the tools host a base unit added by hand is listed; the list is saved and read back.</summary>
        [Fact]
        public void DeviceAddedByHandIsSavedAndReadBack()
        {
            UseSettings(new RuntimeSettingsSnmpc { SwuSnmpVersion = GlobalConsts.SnmpMode.SnmpV2c });
            StartUnit("oduHBSIntegratedAntenna");
            var provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            provider.ProviderMode = GlobalConsts.SwuProviderMode.Tool;
            provider.InitDevicesForSwu(new List<BLConsts.IpCommunityPair>());   // the window opened by the tools' launch, here with no units
            var list = new SwuDeviceListViewModel(provider, new PackageServiceProvider()) { NewDeviceAddress = Loopback, NewDeviceCommunity = "public" };

            // "Add..." and the input's Add (their commands need WPF's command manager, which Mono lacks).
            Call(list, "ShowAddDeviceDialog");
            Call(list, "AddDevice");
            WaitFor(() => provider.DevicesForSwu.Count == 1 && !provider.IsLoadingDevices, 30);
            Assert.IsType<SwuDeviceBts>(provider.DevicesForSwu.Single());
            Assert.False(provider.IsAddDeviceEnabled);
            string file = Path.Combine(_dir, "devices.txt");
            Assert.True(provider.SaveDeviceConfiguration(file));   // what "Save list..." calls with the chosen file
            provider.RemoveAllDevices();
            // "Add from file..." reads the chosen file's text into AnalizeDeviceList.
            Call(list, "AnalizeDeviceList", File.ReadAllText(file));
            WaitFor(() => provider.DevicesForSwu.Count == 1 && !provider.IsLoadingDevices, 30);
            Assert.Equal(Loopback, provider.DevicesForSwu.Single().IpAddress);
            provider.CleanUp();
        }

        /// <summary>
        /// With the tools' default SNMP setting (V1) the list asks each unit over SNMPv3 first and then
        /// over v2c: a unit from a file with a v3 user and a unit typed by hand that answers v2c only are
        /// listed; a silent unit of the file stays a placeholder. (The v3 unit comes first: the SNMP
        /// library keeps the engine id it found on 127.0.0.1:161.)
        /// </summary>
        [Fact]
        public void DefaultSettingFindsFileAndTypedUnits()
        {
            UseSettings(new RuntimeSettingsSnmpc());
            StartUnit("oduHSUIntegratedAntenna", "admin:secret123:md5:des");
            var provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            provider.ProviderMode = GlobalConsts.SwuProviderMode.Tool;
            provider.InitDevicesForSwu(new List<BLConsts.IpCommunityPair>());
            var list = new SwuDeviceListViewModel(provider, new PackageServiceProvider()) { NewDeviceAddress = Loopback, NewDeviceCommunity = "public" };

            Call(list, "AnalizeDeviceList", "127.0.0.1,public,admin,secret123,MD5,DES\n127.0.0.2,public\n");
            WaitFor(() => provider.DevicesForSwu.Count == 2 && !provider.IsLoadingDevices, 60);
            Assert.IsType<SwuDeviceCpe>(provider.DevicesForSwu.Single(d => d.IpAddress == Loopback));
            Assert.IsType<SwuDeviceDefault>(provider.DevicesForSwu.Single(d => d.IpAddress == "127.0.0.2"));
            provider.RemoveAllDevices();
            _unit.Dispose();
            StartUnit("oduHBSIntegratedAntenna");
            Call(list, "AddDevice");
            WaitFor(() => provider.DevicesForSwu.Count == 1 && !provider.IsLoadingDevices, 30);
            Assert.IsType<SwuDeviceBts>(provider.DevicesForSwu.Single());
            provider.CleanUp();
        }

        /// <summary>
        /// The bulk-backup window backs the listed HSU up into the folder chosen in it; the backup's
        /// entries are relative to its package folder, and opening it (as a restore does) puts the unit's
        /// cfg.ini where the restore reads it.
        /// </summary>
        [Fact]
        public void BulkBackupLandsInTheChosenFolder()
        {
            var settings = new RuntimeSettingsSnmpc();
            settings.PeriodicLoggingSettings.BackupOutputFolder = Path.Combine(_dir, "periodic");
            UseSettings(settings);
            StartUnit("oduHSUIntegratedAntenna");
            StartFlashDisk();
            var window = new BulkBackupMainWindowViewModel(new WindowKey()) { BackupFolder = Path.Combine(_dir, "chosen") };
            // The launch's unit (015 ShellViewModel, BULK_BACKUP).
            window.Provider.InitDevicesForSwu(new List<BLConsts.IpCommunityPair> { new BLConsts.IpCommunityPair(Loopback, "private", null, null,
                GlobalConsts.AuthenticationMode.MD5, GlobalConsts.SnmpV3PrivacyMode.DES, GlobalMethods.GetSnmpMode("snmpV1")) });
            WaitFor(() => window.Provider.DevicesForSwu.Count == 1 && !window.Provider.IsLoadingDevices, 30);

            window.StartBackup();

            WaitFor(() => Directory.Exists(window.BackupFolder) && Directory.GetFiles(window.BackupFolder, "127.0.0.1_*.backup").Length == 1, 60);
            string backup = Directory.GetFiles(window.BackupFolder).Single();
            CAESCryptoNEW.DecryptFile(backup, backup + ".zip", GlobalMethods.GetAppSettingsKey("swupackagekey"));
            using (var zip = new ZipFile(backup + ".zip"))
                Assert.All(zip.Cast<ZipEntry>(), entry => Assert.StartsWith(".", entry.Name));
            Assert.True(CSWUHandler.OpenSWUPacket(backup));
            Assert.Equal("unit CFG/cfg.ini", File.ReadAllText(CSWUHandler.SwuSourcePath + "\\flashDisk\\HighLink\\CFG\\cfg.ini"));
            Directory.Delete(CSWUHandler.SwuSourcePath, true);
            window.Provider.CleanUp();
        }

        /// <summary>
        /// The tools' restore lists the unit (015 ShellViewModel, SHOW_RESTORE_ALL_TAB); the VxWorks
        /// restore window's helper (SwuStandAloneProvider, RestoreFull) backs it up over FTP; it asks with the
        /// backup's release; No leaves the unit as it is; the window's Yes with "Keep Licenses" puts the backup's
        /// cfg.ini back, keeps the unit's device.ini and, as the unit reports two-step reset, resets it.
        /// </summary>
        [Fact]
        public void VxWorksRestorePutsTheBackupsCfgIniBack()
        {
            UseSettings(new RuntimeSettingsSnmpc());
            StartUnit("oduHSUIntegratedAntenna");
            // One digit a feature in SwFeature's order: two-step reset there ('0', 008 TwoStepResetSupported), those before it off.
            _unit.Set("SoftwareCapabilities", new string('0', (int)SwFeature.TwoStepReset + 1));
            StartFlashDisk();
            var provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IRestoreProvider>();
            var loaded = new ManualResetEvent(false);
            provider.DevicesLoadingFinished += () => loaded.Set();
            provider.InitDevicesForSwu(new List<BLConsts.IpCommunityPair> { new BLConsts.IpCommunityPair(Loopback, "private", null, null,
                GlobalConsts.AuthenticationMode.MD5, GlobalConsts.SnmpV3PrivacyMode.DES, GlobalMethods.GetSnmpMode("snmpV1")) });
            Assert.True(loaded.WaitOne(30000));
            _services[typeof(ISwuStandAloneProvider)] = new SwuStandAloneProvider();   // 015 ShellBootstrapper
            var unit = (IRestorable)provider.DevicesForSwu[0];
            var window = RestoreViewModelHelper.GetRestoreViewModel(unit, false, true);
            Assert.IsType<VxWorksRestoreViewModel>(window);
            var helper = IoC.Get<ISwuStandAloneProvider>().DeviceBackupRestoreHelper(unit, GlobalConsts.BackupRestoreModes.RestoreFull);
            var finished = new BlockingCollection<BackupRestoreStatus>();
            helper.OnFinishBackupRestore += finished.Add;
            string backup = Path.Combine(_dir, "unit.backup");
            helper.DefaultBackupFilePath = backup;
            helper.BackupData();
            Assert.True(finished.TryTake(out BackupRestoreStatus status, 60000));
            Assert.Equal(BackupRestoreStatus.BackupCompleted, status);
            string cfg = Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink", "CFG", "cfg.ini");
            File.WriteAllText(cfg, "changed");

            string deviceIni = Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink", "Config", "Odu", "device.ini");
            File.WriteAllText(deviceIni, "unit's licences");
            var questions = new List<string>();
            helper.OnStartFtpRestore += (message, release, askToKeepLicenses) =>
            {
                questions.Add(release + " " + askToKeepLicenses);
                helper.IsCanceled = true;   // the window's question answered No
            };

            helper.FileToRestore = backup;   // the window's file (ProcessFileForRestore)
            Assert.NotEmpty(helper.GetBackupReleaseData());
            helper.RestoreData(true);
            Assert.True(finished.TryTake(out status, 60000));
            Assert.Equal(BackupRestoreStatus.RestoreStoppedByUser, status);
            Assert.Equal("changed", File.ReadAllText(cfg));
            var windows = new List<object>();
            _services[typeof(IWindowManager)] = new Answers(windows);
            Call(window, "ProcessFileForRestore", backup);
            LoginFlowTests.WithoutRunnerContext(() => window.RunCommand.Execute(null));

            WaitFor(() => windows.Count == 2, 60);   // the question, then the status
            WaitFor(() => _unit.Get("Reset") == "3");   // 008 SwuSnmpBasedDeviceBase.SetReset
            Assert.Equal(new[] { "4.9.35_b100_Jan 01 2024 True" }, questions);
            Assert.Equal("unit CFG/cfg.ini", File.ReadAllText(cfg));
            Assert.Equal("unit's licences", File.ReadAllText(deviceIni));
            provider.CleanUp();
        }

        /// <summary>
        /// The configuration dialog's Backup of a base unit (after a 019 login) keeps its configuration features
        /// (005 IConfigurationUploadProvider); its Restore configuration (006 VxWorksRestoreViewModel, as 016 RestoreData
        /// opens it) opens the per-feature window (004 WindowFactory) on them, and restoring the system feature writes
        /// the backup's contact to the unit. When the unit refuses the feature, the rollback that the dialog then offers
        /// (answered Yes, the unit's cfg.ini changed since the dialog's safety backup) puts that backup back.
        /// </summary>
        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void ConfigurationRestoreOpensTheFeatureWindowAndRestoresAFeature(bool refused)
        {
            StartFlashDisk();
            using (var login = new BaseUnitDialogsTests())
            {
                var windows = new List<object>();
                login._services[typeof(ISwuStandAloneProvider)] = new SwuStandAloneProvider();
                login._services[typeof(IPelveTroProvider)] = new PelveTro.PelveTroProvider();
                login._services[typeof(IWindowFactory)] = new WmuxLogin.WindowFactory();
                // The rollback question is answered after the dialog's safety backup, the unit's cfg.ini changed since.
                File.Delete(Path.Combine(GlobalMethods.GetMyDocumentsFolderPath(), string.Format("{0}_{1:dd.MM.yyyy}.backup", Loopback, DateTime.Today)));
                string cfg = Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink", "CFG", "cfg.ini");
                login._services[typeof(IWindowManager)] = new Answers(windows, box =>
                {
                    if (box.Title == "Rollback")
                        File.WriteAllText(cfg, "changed");
                });
                login._unit.Set(MibAttributes.IpAddress, Loopback);
                login._unit.Set(MibAttributes.GpsState, ((int)GpsStates.Undefined).ToString());
                login._unit.Set("SwRevision", "4.9.35_b100_Jan 01 2024");
                login.Load(BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR);   // the dialog's pages
                var bts = (IRestorable)login.Bts;
                var helper = IoC.Get<ISwuStandAloneProvider>().DeviceBackupRestoreHelper(bts, GlobalConsts.BackupRestoreModes.Backup);
                var finished = new BlockingCollection<BackupRestoreStatus>();
                helper.OnFinishBackupRestore += finished.Add;
                string backup = Path.Combine(_dir, "bts.backup");
                helper.DefaultBackupFilePath = backup;
                LoginFlowTests.WithoutRunnerContext(helper.BackupData);
                Assert.True(finished.TryTake(out BackupRestoreStatus status, 90000));
                Assert.Equal(BackupRestoreStatus.BackupCompleted, status);
                login._unit.Set("SysContact", "Mast 9");
                login.Load(BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR);

                var restore = RestoreViewModelHelper.GetRestoreViewModel(bts, true, false);
                Call(restore, "ProcessFileForRestore", backup);
                LoginFlowTests.WithoutRunnerContext(() => restore.RunCommand.Execute(null));
                WaitFor(() => windows.OfType<ConfigurationRestoreViewModel>().Any(), 30);
                var window = windows.OfType<ConfigurationRestoreViewModel>().Single();
                Call(window, "OnViewLoaded", new object());
                foreach (IObjectViewModel feature in window.FeatureData.Children)
                    ((IFeature)feature.Model).IsSelected = ((IFeature)feature.Model).Name == GlobalResource.SystemFeatureTitle;
                login._unit.Refuse("SysContact", refused);
                LoginFlowTests.WithoutRunnerContext(() => window.RunCommand.Execute(null));

                if (refused)
                {
                    WaitFor(() => window.BusyText == GlobalResource.RollbackFinished, 90);
                    Assert.Equal("unit CFG/cfg.ini", File.ReadAllText(cfg));
                }
                else
                    WaitFor(() => login._unit.Get("SysContact") == "Mast 3", 60);
            }
        }

        /// <summary>An upgrade run copies the package to the unit's folder and keeps its HighLink tree (case-sensitive file system).</summary>
        [Fact]
        public void UpgradeCopyKeepsTheHighLinkFolder()
        {
            string package = Path.Combine(_dir, "package");
            Directory.CreateDirectory(Path.Combine(package, "SWUpgrade", "FlashDisk", "HighLink", "Bin"));
            File.WriteAllText(Path.Combine(package, "SWUpgrade", "FlashDisk", "HighLink", "Bin", "oduComp"), "image");
            string work = Path.Combine(_dir, Loopback);

            SwuProcessHelper.CopyDirectory(package, work);

            Assert.True(SwuProcessHelper.RenameHighLinkDirectory(GlobalConsts.eProjectType.eCpe, work, false));
            Assert.True(File.Exists(Path.Combine(work, "SWUpgrade", "FlashDisk", "HighLink", "Bin", "oduComp")));
        }

        /// <summary>The manager sits beside RW_Tools.exe, and AlignmentDebugInfo.exe beside the main program's data layer.</summary>
        [Fact]
        public void BuildPutsTheManagerAndTheDebugCollectorWhereTheyAreStarted()
        {
            string configuration = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Name;
            string root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."));
            string tools = Path.Combine(root, "RWTools", "bin", configuration);
            string manager = Path.Combine(root, "WmuxLogin", "bin", configuration);

            Assert.True(File.Exists(Path.Combine(tools, "RW_Tools.exe")));
            Assert.True(File.Exists(Path.Combine(tools, "RENRELORManager.exe")));
            Assert.True(File.Exists(Path.Combine(manager, "WmuxDALCommon.dll")));
            Assert.True(File.Exists(Path.Combine(manager, "AlignmentDebugInfo.exe")));
        }

        /// <summary>
        /// The VxWorks restore window's view has the name that the Caliburn stand-in's lookup
        /// (WindowManager.LocateView) forms from its model's: ".ViewModels." to ".Views.", less "Model".
        /// The lookup creates the WPF view, which Mono cannot: the name is read from BraveRo's metadata.
        /// </summary>
        [Fact]
        public void VxWorksRestoreViewIsWhereTheViewLookupLooks()
        {
            string view = typeof(VxWorksRestoreViewModel).FullName.Replace(".ViewModels.", ".Views.");
            using (var pe = new PEReader(File.OpenRead(typeof(VxWorksRestoreViewModel).Assembly.Location)))
            {
                MetadataReader metadata = pe.GetMetadataReader();
                Assert.Contains(view.Substring(0, view.Length - "Model".Length), metadata.TypeDefinitions.Select(metadata.GetTypeDefinition)
                    .Select(type => metadata.GetString(type.Namespace) + "." + metadata.GetString(type.Name)));
            }
        }

        private void UseSettings(RuntimeSettingsSnmpc settings)
        {
            _services[typeof(IRuntimeSettingsSnmpc)] = settings;
            _services[typeof(ISwuSettings)] = settings;
        }

        /// <summary>The window manager: records each window, in a host that closes it; a message box is answered Yes (OK where it has no Yes), its box ticked.</summary>
        internal sealed class Answers : IWindowManager
        {
            private readonly List<object> _windows;
            private readonly Action<MessageBoxViewModel> _beforeAnswer;

            public Answers(List<object> windows, Action<MessageBoxViewModel> beforeAnswer = null)
            {
                _windows = windows;
                _beforeAnswer = beforeAnswer;
            }

            public bool? ShowDialog(object rootModel, object context = null, IDictionary<string, object> settings = null)
            {
                ShowWindow(rootModel);
                var box = rootModel as MessageBoxViewModel;
                if (box != null)
                {
                    _beforeAnswer?.Invoke(box);
                    box.SaveResult = box.IsRememberVisible;   // its box ticked
                    (box.YesCommand.CanExecute(null) ? box.YesCommand : box.OkCommand).Execute(null);
                }
                return true;
            }

            public void ShowWindow(object rootModel, object context = null, IDictionary<string, object> settings = null)
            {
                _windows.Add(rootModel);
                ((IChild)rootModel).Parent = new Conductor<object>();   // the window that hosts it (WPF's can't run here)
            }
        }

        /// <summary>The unit; with a v3 user it answers no community of the tests.</summary>
        private void StartUnit(string product, string user = null)
        {
            var options = new UnitOptions { Port = 161, MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"), Product = product };
            if (user != null)
            {
                options.Users.Add(user);
                options.ReadCommunity = options.WriteCommunity = "other";
            }
            _unit = new UnitAgent(options);
            _unit.Set("MajorAgentVersion", "31");
            _unit.Set("MinorAgentversion", "90");
            _unit.Set("SwRevision", "4.9.35_b100_Jan 01 2024");
            _unit.Start();
        }

        /// <summary>The unit's flash disk: the FTPS server's folder with the files a backup reads.</summary>
        private void StartFlashDisk()
        {
            // The unit's FTP server runs in this process on the thread pool, where the restore's own transfers block
            // pool threads too; Mono grows the pool slowly, so a transfer's final reply could come after the client's timeout.
            ThreadPool.SetMinThreads(32, 32);
            _ftps = new FtpsServerWrapper();
            _services[typeof(FtpsServerWrapper)] = _ftps;
            bool started = false;
            _ftps.StartServer((ok, msg) => started = ok, CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD, 1, Loopback);
            Assert.True(started);
            string flashDisk = Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink");
            foreach (string file in new[] { "Bin/oduComp", "CFG/cfg.ini", "MNG/MibLnk.txt", "Config/Defaults/defaults.ini", "Config/Defaults/ComboBands.ini", "Config/Odu/device.ini" })
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(flashDisk, file)));
                File.WriteAllText(Path.Combine(flashDisk, file), "unit " + file);
            }
        }

        /// <summary>The scheduled backup's job file, DES-encrypted as the web launch leaves it.</summary>
        private static void WriteBackupJob(params string[] ips)
        {
            string devices = string.Join(",", ips.Select(ip => "{\"deviceType\":\"su\",\"ip\":\"" + ip + "\",\"port\":\"161\",\"protocol\":\"snmpV1\",\"readCommunity\":\"public\",\"writeCommunity\":\"private\",\"authType\":\"MD5\",\"encryptType\":\"DES\"}"));
            Directory.CreateDirectory(GlobalConsts.NmsTempFolderRnmsPath);
            File.WriteAllText(GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup",
                DesCrypto.Encrypt("{\"version\":\"v1\",\"feature\":\"backup\",\"devicesAccess\":[" + devices + "]}", GlobalMethods.GetAppSettingsKey("mdapi")));
        }

        internal static void Call(object target, string method, params object[] arguments)
        {
            target.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(target, arguments);
        }

        private static void WaitFor(Func<bool> condition, int seconds = 10)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                if (DateTime.Now > end)
                    throw new TimeoutException("waited " + seconds + " s");
                Thread.Sleep(200);
            }
        }
    }
}
