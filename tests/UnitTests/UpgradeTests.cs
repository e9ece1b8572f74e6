using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrireNor;
using BrireNor.Helpers;
using BrireNor.UpgradeTools;
using BrireNor.WinForm;
using Caliburn.Micro;
using ICSharpCode.SharpZipLib.Zip;
using Microsoft.Win32;
using SnmpUnit;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxSnmpMng;
using WmuxTreeGridView;
using Xunit;
using ZalmeRio.Ftps;

namespace UnitTests
{
    /// <summary>The upgrade tests bind FTP port 21 (the code fixes it): they run alone, after the others.</summary>
    [CollectionDefinition("Upgrade tools", DisableParallelization = true)]
    public class UpgradeToolsCollection
    {
    }

    /// <summary>
    /// 017's WinForms upgrade screen and 013's upgrade tools against the SNMP unit stand-in and 003's
    /// FTPS server on 127.0.0.1: the unit's flash disk is the server's folder (user renrelor, password
    /// from the app settings); an upgrade package is built as the tools read it (an AES-encrypted zip
    /// with swu.xml, key from the app settings).
    /// </summary>
    [Collection("Upgrade tools")]
    public class UpgradeTests : IDisposable
    {
        /// <summary>
        /// Serves as both the FTPS bind address and the device address the tools contact, so
        /// uploads and downloads go to the local server's folder.
        /// </summary>
        private const string Loopback = "127.0.0.1";
        /// <summary>
        /// Unique per test instance. It holds packages, backups and the two SWU backup folders, and
        /// Dispose deletes it recursively.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "Upgrade_" + Guid.NewGuid().ToString("N"));
        private readonly FtpsServerWrapper _ftps = new FtpsServerWrapper();
        /// <summary>
        /// Captured at construction so Dispose can put back the process-wide resolver that other
        /// test classes also replace.
        /// </summary>
        private readonly Func<Type, string, object> _previousIoC = IoC.GetInstance;
        /// <summary>
        /// Looked up by exact type only. Any type that is not a key resolves to null, and the key
        /// argument is ignored.
        /// </summary>
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();

        public UpgradeTests()
        {
            Directory.CreateDirectory(_dir);
            // Locator answers factory requests with itself and singleton service requests with its
            // FtpLoggerService.
            _services[typeof(IServiceLocator)] = new Locator();
            _services[typeof(ISwuSettings)] = new SwuSettings { BulkBakupFolder = _dir, SwuBackupFolderPath = _dir };
            _services[typeof(FtpsServerWrapper)] = _ftps;
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;

            // If StartServer returns before its callback has run, started stays false and the
            // assert fails with the message "no callback".
            bool started = false;
            string error = "no callback";
            // The credentials are CSWUHandler's own constants, so the tools' FTP logins match the
            // server's account.
            _ftps.StartServer((ok, msg) => { started = ok; error = msg; }, CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD, 1, Loopback);
            Assert.True(started, error);
            // The unit's flash disk: its ODU files, as the backup reads them.
            foreach (string file in new[] { "Bin/oduComp", "CFG/cfg.ini", "MNG/MibLnk.txt", "Config/Odu/device.ini", "Config/Defaults/defaults.ini" })
            {
                // FlashDisk lies under DefaultSettings.Settings.SwuFolderPath, which Dispose
                // deletes, so each test reseeds these files.
                string path = Path.Combine(FlashDisk, file);
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                // Each file holds "unit " plus its relative path, e.g. "unit
                // Config/Odu/device.ini", which the ini download test compares byte for byte.
                File.WriteAllText(path, "unit " + file);
            }
        }

        public void Dispose()
        {
            // Stopping the server first frees port 21 for the next test in the non-parallel
            // collection.
            _ftps.StopServer();
            IoC.GetInstance = _previousIoC;
            Directory.Delete(_dir, true);
            // This also removes the seeded flash disk and any package the helpers unpacked under
            // the same root.
            if (Directory.Exists(DefaultSettings.Settings.SwuFolderPath))
                Directory.Delete(DefaultSettings.Settings.SwuFolderPath, true);
        }

        private static string FlashDisk
        {
            // Root of the unit's files as the FTPS server exposes them. Test assertions read
            // uploaded files back from here.
            get { return Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink"); }
        }

        /// <summary>The screen opens its package, lists the unit that the SNMP discovery reads and, started
        /// with backup, backs the unit up over FTP (the first step of its upgrade); the next step runs the
        /// package's Windows generator (su.bat), which cannot run here and is shown in the row.</summary>
        [Fact]
        public void ScreenListsTheUnitAndBacksItUpOverFtp()
        {
            // The adapter below connects to unit.Port, read after Start, rather than to the
            // configured value.
            var unit = new UnitAgent(new UnitOptions { Port = 0, Product = "odu2KIntegratedAntenna", MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt") });
            // sysName is what the grid shows in the site row's third cell, asserted as "unit-one".
            unit.Set("sysName", "unit-one");
            unit.Set("winlink1000OduAdmSwRev", "4.2.10");
            unit.Set("winlink1000OduAdmConnectionType", "1");
            unit.Start();
            string company = "UpgradeTest" + Guid.NewGuid().ToString("N");
            // A fresh company name gives a private HKCU key whose packagePath points the screen at
            // _dir. The finally block deletes it.
            Registry.CurrentUser.CreateSubKey(@"SOFTWARE\" + company + @"\Manager\SWU").SetValue("packagePath", _dir);
            // The file name SWU_2k.swu matches the RENRELOR2000 project type set on the adapter.
            // swu_version is passed as "1.0" here instead of the default.
            MakePackage(Path.Combine(_dir, "SWU_2k.swu"), "WMUX5000", "4.5.40", "1.0");
            string backups = Path.Combine(_dir, "backups");
            Directory.CreateDirectory(backups);
            var adapter = new CBLCommunicationAdapter(new SBLControllerParams
            {
                ODUIPENDPoint = new IPEndPoint(IPAddress.Loopback, unit.Port), ReadOnlyCommunity = "public", ReadWriteCommunity = "private",
                Prefix = "1.3.6.1.4.1.4458", ShortInterval = 2000, BackgroundInterval = 2000, MaxNumberOfSNMPRetries = 1, NumberOfSimultaneousPackets = 1
            });
            SNMPVariables detected = null;
            // One GET of sysObjectID through the adapter before the screen uses it. The variables
            // returned in detected are not checked.
            adapter.GetData(new List<string> { "sysObjectID|0" }, GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref detected);
            adapter.ProjectType = GlobalConsts.eProjectType.RENRELOR2000;   // the package file SWU_2k.swu

            frmSoftwareUpgradeMain screen = null;
            Form host = null;
            // Mono's WindowsFormsSynchronizationContext posts to one control of the process's first UI thread
            // (an earlier test's): the screen's background workers report to this thread's form instead.
            WindowsFormsSynchronizationContext.AutoInstall = false;
            // This thread owns host and screen. Application.Run pumps its messages until
            // host.Close runs, which lets ui.Join return.
            var ui = new Thread(() =>
            {
                host = new Form { Width = 1080, Height = 720 };
                SynchronizationContext.SetSynchronizationContext(new FormContext(host));
                screen = new frmSoftwareUpgradeMain
                {
                    BL_CLAdapter = adapter, WmuxCompany = company, SeltaVelName = "Manager", LocalRoCommunity = "public",
                    LocalRwCommunity = "private", DevicesForSwu = new List<string> { Loopback }, SwuSnmpVersion = GlobalConsts.SnmpMode.V1,
                    Dock = DockStyle.Fill
                };
                host.Controls.Add(screen);
                Application.Run(host);
            });
            // WinForms needs a single-threaded apartment, and it must be set before Start.
            ui.SetApartmentState(ApartmentState.STA);
            ui.Start();
            try
            {
                // Polls until the host's handle exists, then reads the private treeGVJobs field by
                // reflection.
                var grid = (TreeGridView)WaitFor(() => host != null && host.IsHandleCreated ? Field(screen, "treeGVJobs") : null);
                // Controls belong to the UI thread, so every read goes through OnUi. The site row
                // is the first child of the first root node, once discovery has filled it.
                TreeGridNode site = WaitFor(() => OnUi(host, () => grid.Nodes.Count > 0 && grid.Nodes[0].Nodes.Count > 0 ? grid.Nodes[0].Nodes[0] : null));
                Assert.Equal(Loopback, OnUi(host, () => site.Cells[1].Value));
                Assert.Equal("unit-one", OnUi(host, () => site.Cells[2].Value));
                // This is the package's release property: "4.5.40" plus the "_b100_Jan 01 2024"
                // suffix that MakePackage appends.
                Assert.Equal("4.5.40_b100_Jan 01 2024", OnUi(host, () => ((TextBox)Field(screen, "txRelease")).Text));

                OnUi(host, () =>
                {
                    ((CheckBox)Field(screen, "chbIsBackUpNeeded")).Checked = true;
                    ((TextBox)Field(screen, "txBackUpFolder")).Text = backups;
                    // StartSWUProcess is non-public, so it is invoked by reflection. It runs on
                    // the UI thread after the backup checkbox and folder are set.
                    screen.GetType().GetMethod("StartSWUProcess", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(screen, null);
                    return true;
                });
                // WaitFor treats an empty string as not ready, so this waits up to 120 s for the
                // Error cell to get text.
                string error = WaitFor(() => OnUi(host, () => site.Cells[(int)eColumnNames.Error].Value as string), 120);
                Assert.Equal(GlobalResource.ERROR_3007_GenerationFilesFailed, error);

                // Single also asserts that exactly one backup named after the unit's address was
                // written.
                string backup = Directory.GetFiles(backups, "127.0.0.1_*.backup").Single();
                string zip = backup + ".zip";
                // The backup is decrypted with the same package key MakePackage uses, then opened
                // as a zip.
                CAESCryptoNEW.DecryptFile(backup, zip, GlobalMethods.GetAppSettingsKey("swupackagekey"));
                using (var archive = new ZipFile(zip))
                    Assert.Contains(archive.Cast<ZipEntry>(), e => e.Name.Replace('\\', '/').EndsWith("Config/Odu/device.ini"));
            }
            finally
            {
                // Close must run on the UI thread. Closing the form ends Application.Run, and Join
                // waits at most 10 s for that.
                if (host != null)
                    host.BeginInvoke(new Action(host.Close));
                ui.Join(10000);
                WindowsFormsSynchronizationContext.AutoInstall = true;
                // Adapter and agent are disposed only after the UI thread has been given time to
                // stop using them.
                adapter.Dispose();
                unit.Dispose();
                Registry.CurrentUser.DeleteSubKeyTree(@"SOFTWARE\" + company, false);
            }
        }

        /// <summary>The package reader gives the package's type, which the factory turns into the upgrade
        /// controller; with no package it gives the backup controller.</summary>
        [Fact]
        public void PackageTypeChoosesTheUpgradeControllerAndNoPackageTheBackupController()
        {
            MakePackage(Path.Combine(_dir, "p.swu"), "SAVANNA", "4.9.34");
            // Opening unpacks the package where PackageServiceProvider reads swu.xml from.
            Assert.True(SwuProcessHelper.OpenSwuPacket(Path.Combine(_dir, "p.swu")));
            var package = new PackageServiceProvider();
            Assert.True(package.UpdateSwuPropertiesFromXml(out bool compatible));
            Assert.True(compatible);
            Assert.Equal(GlobalConsts.eProjectType.SAVANNA, package.PackageProjectType);
            Assert.True(package.RecoverySupported);

            var provider = new SoftwareUpgradeProvider(null);
            using (var controller = UpgradeProcessFactory.GetProcessController(provider, package))
                Assert.Equal("UpgradeProcessController5K", controller.GetType().Name);
            using (var controller = UpgradeProcessFactory.GetProcessController(provider, null))
                Assert.IsType<BackupProcessController>(controller);
            package.CleanUp();
        }

        /// <summary>Recovery writes the unit's recovery data into its copy of the package and puts it and the
        /// CPU's ODU image on the unit by FTP; a restart whose telnet login the unit refuses is reported as failed.</summary>
        [Fact]
        public void RecoveryFilesGoToTheUnitByFtp()
        {
            string work = Path.Combine(_dir, "recovery");
            // The work folder mirrors the package layout. oduCompPQ2 is the image that is uploaded
            // for eCPUId.PQ2.
            string bin = Path.Combine(work, "SWUpgrade", "FlashDisk", "HighLink", "Bin");
            Directory.CreateDirectory(bin);
            File.WriteAllText(Path.Combine(bin, "oduCompPQ2"), "new image");
            var helper = new DeviceRecoveryHelper();
            var data = new RecoveryDataItem(Loopback, "SN123", "5", "S1", 20, GlobalConsts.eCPUId.PQ2);

            // The message that GenerateRecoveryFiles returns is passed on to UploadFilesFtp.
            Assert.True(helper.GenerateRecoveryFiles(data, work, out string message));
            Assert.True(helper.UploadFilesFtp(work, Loopback, GlobalConsts.eCPUId.PQ2, message));

            // The uploaded files are read back from the FTPS server's folder, where the unit's
            // flash disk is.
            Assert.Equal("new image", File.ReadAllText(Path.Combine(FlashDisk, "Bin", "oduCompPQ2")));
            Assert.Contains("SerialNumber=SN123", File.ReadAllLines(Path.Combine(FlashDisk, "Config", "Odu", "recovery.ini")));
            // A telnet server on port 23 whose password differs from the one the recovery sends.
            using (var unit = new TelnetUnit.UnitServer(23, "not the recovery's password"))
            {
                unit.Start();
                Assert.False(helper.ResetDeviceViaTelnet(Loopback)); // the unit refuses the login
            }
        }

        /// <summary>An upgrade without backup takes both the unit's device.ini and its defaults.ini into its copy of the
        /// package, where the package's generator reads them (as a backup puts them there).</summary>
        [Fact]
        public void UpgradeWithoutBackupTakesTheUnitsIniFiles()
        {
            // Built by string concatenation with backslashes, the same form CSWUHandler uses for
            // its paths.
            string work = CSWUHandler.SwuDestinationPath + Loopback + "\\SWUpgrade\\";
            Directory.CreateDirectory(work);   // the package's copy (ExecuteUpgradeProcess)
            try
            {
                // The download reads the files seeded on the flash disk by the constructor.
                Assert.True(CSWUHandler.DownloadConfigurationFiles(Loopback));
                Assert.Equal("unit Config/Odu/device.ini", File.ReadAllText(work + "device.ini"));
                Assert.Equal("unit Config/Defaults/defaults.ini", File.ReadAllText(work + "defaults.ini"));
            }
            finally
            {
                // Removes the whole per-address folder, not just the SWUpgrade subfolder.
                Directory.Delete(CSWUHandler.SwuDestinationPath + Loopback, true);
            }
        }

        /// <summary>A package's copy list naming the vxComp ODU image puts it with the ODU images to copy.</summary>
        [Fact]
        public void CopyListPutsVxCompWithTheOduImages()
        {
            var site = new BrireNor.WinForm.SiteForSWU(new BrireNor.WinForm.SiteDataSwu());
            // The key is the file's path in the package, and "copy" is its action.
            site.UpdateFilesList(new Dictionary<string, string> { { "/Bin/vxComp", "copy" } });
            Assert.Equal("/Bin/vxComp", site.OduBinFiles[BrireNor.WinForm.SiteForSWU.FilesOrder.vxComp]);
        }

        /// <summary>A package opens to its settings and files.</summary>
        [Fact]
        public void PackageOpensToItsSettings()
        {
            MakePackage(Path.Combine(_dir, "q.swu"), "GEOS4", "4.5.40");
            Assert.True(CSWUHandler.OpenSWUPacket(Path.Combine(_dir, "q.swu")));
            // The settings come from swu.xml in the unpacked source folder, keyed by each
            // property's name attribute.
            var settings = CSWUHandler.GetDictOfAllSettings(CSWUHandler.SwuSourcePath + CSWUHandler.SWU_PACKAGE_XML_NAME);
            Assert.Equal("GEOS4", settings["project_type"]);
            // The image entry's path inside the package reappears under SwuSourcePath once the
            // package is opened.
            Assert.True(File.Exists(CSWUHandler.SwuSourcePath + @"\SWUpgrade\FlashDisk\HighLink\Bin\oduComp"));
            Directory.Delete(CSWUHandler.SwuSourcePath, true);
        }

        /// <summary>013's file crypto: a file that EncryptFile wrote decrypts to the same bytes.</summary>
        [Fact]
        public void EncryptedFileDecryptsToItsOwnBytes()
        {
            // The helper class is fetched by name from the assembly that defines
            // PackageServiceProvider, and its methods are called statically (null target).
            Type crypto = typeof(PackageServiceProvider).Assembly.GetType("BrireNor.Helpers.CryptographyHelper");
            string plain = Path.Combine(_dir, "plain.txt"), encrypted = Path.Combine(_dir, "plain.enc"), decrypted = Path.Combine(_dir, "plain.out");
            File.WriteAllText(plain, "unit configuration");
            crypto.GetMethod("EncryptFile").Invoke(null, new object[] { plain, encrypted, "secret" });
            crypto.GetMethod("DecryptFile").Invoke(null, new object[] { encrypted, decrypted, "secret" });
            // Byte equality, so any padding or header left by the encryption would fail the test.
            Assert.Equal(File.ReadAllBytes(plain), File.ReadAllBytes(decrypted));
        }

        /// <summary>A package as the tools read it: entries under ".\SWU_2k\", zipped and AES-encrypted.</summary>
        private static void MakePackage(string path, string projectType, string release, string swuVersion = "10.0")
        {
            // The plain zip is written beside the target, encrypted into path and then deleted, so
            // only the encrypted package remains.
            string zip = path + ".zip";
            using (var stream = new ZipOutputStream(File.Create(zip)))
            {
                // For example, projectType "GEOS4" and release "4.5.40" give project_type GEOS4
                // and release "4.5.40_b100_Jan 01 2024".
                Add(stream, @".\SWU_2k\swu.xml", "<properties><property name=\"swu_type\">swu</property><property name=\"swu_version\">" + swuVersion + "</property>" +
                    "<property name=\"project_type\">" + projectType + "</property><property name=\"release\">" + release + "_b100_Jan 01 2024</property>" +
                    "<property name=\"description\">test package</property></properties>");
                // The entry name uses backslashes and a leading ".\", which the readers above
                // expect.
                Add(stream, @".\SWU_2k\SWUpgrade\FlashDisk\HighLink\Bin\oduComp", "package image");
                // The screen test relies on this generator not running on this platform, which
                // yields the ERROR_3007 row.
                Add(stream, @".\SWU_2k\su.bat", "rem generator of the unit's files\r\n");
            }
            CAESCryptoNEW.EncryptFile(zip, path, GlobalMethods.GetAppSettingsKey("swupackagekey"));
            File.Delete(zip);
        }

        private static void Add(ZipOutputStream stream, string name, string content)
        {
            stream.PutNextEntry(new ZipEntry(name));
            // ASCII is enough here because every content string passed in is ASCII.
            byte[] bytes = System.Text.Encoding.ASCII.GetBytes(content);
            stream.Write(bytes, 0, bytes.Length);
        }

        private static object Field(object target, string name)
        {
            // Only instance non-public fields declared on the runtime type are found. A wrong name
            // yields null from GetField, and then a NullReferenceException.
            return target.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(target);
        }

        private static T OnUi<T>(Control control, Func<T> read)
        {
            // Control.Invoke blocks until read has run on the control's thread, then returns its
            // result, which is cast to T.
            return (T)control.Invoke(read);
        }

        /// <summary>
        /// Returns the first value from read that is neither null nor an empty string, polling
        /// every 200 ms. It throws TimeoutException after the given number of seconds, and any
        /// exception from read propagates at once.
        /// </summary>
        private static T WaitFor<T>(Func<T> read, int seconds = 60) where T : class
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (DateTime.Now < end)
            {
                T value = read();
                if (value != null && !(value is string s && s.Length == 0))
                    return value;
                Thread.Sleep(200);
            }
            throw new TimeoutException("waited " + seconds + " s");
        }

        /// <summary>
        /// Posts go through BeginInvoke (asynchronous) and sends through Invoke (blocking), both on
        /// the form's thread. The form's handle must exist before either is used.
        /// </summary>
        private sealed class FormContext : SynchronizationContext
        {
            private readonly Form _form;

            public FormContext(Form form)
            {
                _form = form;
            }

            public override void Post(SendOrPostCallback d, object state)
            {
                _form.BeginInvoke(d, state);
            }

            public override void Send(SendOrPostCallback d, object state)
            {
                _form.Invoke(d, state);
            }
        }

        /// <summary>
        /// Answers factory requests with itself and service requests with one FtpLoggerService, or
        /// null when T is not something that logger implements. The remove methods do nothing.
        /// </summary>
        private sealed class Locator : IServiceLocator, ISingletoneServiceFactory
        {
            private readonly FtpLoggerService _logger = new FtpLoggerService();

            public T ServiceFactory<T>() where T : class, IServiceFactory
            {
                return this as T;
            }

            public T Service<T>() where T : class, ISingletoneService
            {
                return _logger as T;
            }

            public void RemoveAllServices()
            {
            }

            public void RemoveService<T>() where T : ISingletoneService
            {
            }
        }

        /// <summary>
        /// Plain auto-properties. The constructor sets only the two folder paths, and
        /// IsIndirectForSnmpRadius is always false.
        /// </summary>
        private sealed class SwuSettings : ISwuSettings
        {
            public string SwuPackagePath { get; set; }
            public string SwuBackupFolderPath { get; set; }
            public string SwuConfigFolder { get; set; }
            public GlobalConsts.SnmpMode SwuSnmpVersion { get; set; }
            public string BulkBakupFolder { get; set; }
            public bool IndirectSoftwareUpgrade { get; set; }
            public bool IndirectBackup { get; set; }
            public int DelayTimeBeforeSwuBackRestore { get; set; }
            public int SwuLimitDevices { get; set; }
            public int CheckSecurityInterval { get; set; }
            public bool IsFtpLogerOn { get; set; }
            public GlobalConsts.eUserType UserType { get; set; }
            public GlobalConsts.eUserType UserTypePriorSwu { get; set; }
            public bool? FtpFileTransferring { get; set; }
            public bool IsIndirectForSnmpRadius { get { return false; } }
        }
    }
}
