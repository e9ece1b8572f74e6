using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using BraneRex;
using BrireNor.WinForm;
using Caliburn.Micro;
using NmsToolsComm.Thrift;
using RW_ToolsDALImpl;
using RW_ToolsDALImpl.Services;
using SnmpUnit;
using Thrift.Protocol;
using Thrift.Server;
using Thrift.Transport;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Helpers;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;
using Xunit;
using ZalmeRio.Ftps;

namespace UnitTests
{
    /// <summary>
    /// The tools program below its WPF shell (015 with 010's back end): its Thrift server, and the
    /// scheduled backup, KPI collection and periodic logging of the SNMP unit stand-in on
    /// 127.0.0.1 (SNMP port 161; the unit's flash disk is 003's FTPS server on port 21, as the
    /// units serve it). The units' job files are written as the web launch leaves them: DES with
    /// the app setting mdapi.
    /// </summary>
    [Collection("Upgrade tools")]
    public class ToolsTests : IDisposable
    {
        private const string Loopback = "127.0.0.1";
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "Tools_" + Guid.NewGuid().ToString("N"));
        private readonly Func<Type, string, object> _previousIoC = IoC.GetInstance;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        private readonly RuntimeSettingsSnmpc _settings = new RuntimeSettingsSnmpc();
        private FtpsServerWrapper _ftps;
        private UnitAgent _unit;

        public ToolsTests()
        {
            Directory.CreateDirectory(_dir);
            _settings.BulkBakupFolder = Path.Combine(_dir, "backups");
            _settings.SwuBackupFolderPath = _settings.BulkBakupFolder;
            _settings.SyslogSettings.EnableSyslogging = false;
            _settings.PeriodicLoggingSettings.XmlOutputFolder = Path.Combine(_dir, "xml");
            _settings.PeriodicLoggingSettings.BackupOutputFolder = Path.Combine(_dir, "periodic");
            _settings.KpiSettings.PathOutputFolder = Path.Combine(_dir, "kpi");
            _services[typeof(IRuntimeSettingsSnmpc)] = _settings;
            _services[typeof(ISwuSettings)] = _settings;
            _services[typeof(IServiceLocator)] = new ServiceLocatorTools();
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
            _services[typeof(IToolAccess)] = new ToolsAccessController();
        }

        public void Dispose()
        {
            if (_unit != null)
                _unit.Dispose();
            if (_ftps != null)
                _ftps.StopServer();
            IoC.GetInstance = _previousIoC;
            foreach (string job in new[] { "inapi.json.kpi", "inapi.json.backup" })
                File.Delete(GlobalConsts.NmsTempFolderRnmsPath + job);
            Directory.Delete(_dir, true);
        }

        /// <summary>J: a second launch hands its request to the running instance: the server passes it on.</summary>
        [Fact]
        public void ThriftServerAnswersALaunchRequest()
        {
            int port = FreePort();
            var handler = new LaunchRecorder();
            TServer server = ToolsActServer.Start(handler, port);
            try
            {
                var transport = new TSocket(Loopback, port);
                var client = new ToolsActService.Client(new TBinaryProtocol(transport));
                WaitFor(() => { try { transport.Open(); return true; } catch (TTransportException) { return false; } catch (SocketException) { return false; } });
                client.ShowApplication(new StarterParams("v1", "backup")
                {
                    DevicesAccessList = new List<DevicesAccess> { new DevicesAccess("su", Loopback, 161, "snmpV1") { WriteCommunity = "private" } }
                });
                transport.Close();

                Assert.True(handler.Received.WaitOne(10000));
                Assert.Equal(GlobalConsts.eSNMPcFeatures.BACKUP_LOG, GlobalMethods.GetFeature(handler.Params.Feature));
                Assert.Equal(Loopback, handler.Params.DevicesAccessList.Single().Ip);
                Assert.Equal("private", handler.Params.DevicesAccessList.Single().WriteCommunity);
            }
            finally
            {
                server.Stop();
            }
        }

        /// <summary>J: the scheduled backup reads its job file, finds the unit over SNMP and backs it up over FTP.</summary>
        [Fact]
        public void ScheduledBackupWritesTheUnitsBackup()
        {
            StartUnitAndFlashDisk();
            WriteJob("inapi.json.backup", "backup");
            var finished = new ManualResetEvent(false);
            var manager = IoC.Get<IToolAccess>().ScheduledBackupManager;
            manager.OnTaskFinished += () => finished.Set();

            manager.StartProcess();

            Assert.True(finished.WaitOne(TimeSpan.FromSeconds(60)), "backup finished");
            manager.Cleanup();
            Assert.Single(Directory.GetFiles(_settings.BulkBakupFolder, "127.0.0.1_*.backup"));
        }

        /// <summary>J: a job file cut short does not load, and its decrypted copy (the units' communities) is deleted.</summary>
        [Fact]
        public void ScheduledBackupDeletesTheDecryptedJobThatDoesNotLoad()
        {
            Directory.CreateDirectory(GlobalConsts.NmsTempFolderRnmsPath);
            string json = "{\"version\":\"v1\",\"feature\":\"backup\",\"devicesAccess\":[{\"deviceType\":\"su\",\"ip\":\"" + Loopback + "\",\"writeCommunity\":\"private\"";
            File.WriteAllText(GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup", DesCrypto.Encrypt(json, GlobalMethods.GetAppSettingsKey("mdapi")));

            IoC.Get<IToolAccess>().ScheduledBackupManager.StartProcess();

            Assert.False(File.Exists(GlobalConsts.NmsTempFolderRnmsPath + "outapi.json"));
        }

        /// <summary>J: the KPI collection writes the unit's day file and the aggregate of all units.</summary>
        [Fact]
        public void KpiCollectionWritesTheKpiFiles()
        {
            StartUnitAndFlashDisk();
            WriteJob("inapi.json.kpi", "kpi");
            var manager = IoC.Get<IToolAccess>().KpiManager;

            manager.StartKpiProcess();

            string kpi = _settings.KpiSettings.PathOutputFolder;
            string day = kpi + "\\" + Loopback + "\\" + Loopback + "_day.csv";
            string aggregate = kpi + "\\aggregate\\aggregate_day.csv";
            WaitFor(() => File.Exists(day) && File.Exists(aggregate), 60);
            manager.Cleanup();
            Assert.Equal(25, File.ReadAllLines(day).Length);
            Assert.Contains("Availability", File.ReadAllLines(aggregate)[0]);
        }

        /// <summary>
        /// The unit as KpiManager makes it, its KPI read started; no unit answers, so the read fails (today's files, the
        /// hour at zero) and its results stay empty: availability 0, quality 100, integrity 100 an hour.
        /// </summary>
        private static SwuSnmpBasedDeviceBase KpiUnitWhoseReadFails(ISoftwareUpgradeProvider provider)
        {
            var device = provider.CreateDeviceForSwu(Loopback, "private", null, null, GlobalConsts.SnmpMode.V1, "0", GlobalConsts.eCommunityType.eRead, false,
                BLMethods.GetProjectType("su")) as SwuSnmpBasedDeviceBase;
            Assert.NotNull(device);
            var failed = new ManualResetEvent(false);
            device.FinishDueToConnectivityProblem += unreachable => failed.Set();
            device.InitForKpi();
            Assert.True(failed.WaitOne(TimeSpan.FromSeconds(60)), "KPI read failed");
            return device;
        }

        /// <summary>
        /// J: the KPI month and year files (WmuxDALCommon's SwuSnmpBasedDeviceBaseHelper.UpdateKpiFiles, the unit's
        /// hourly write, here at 01:05 and 23:05 of each day of January and February 1st, then 01:05 of February 2nd):
        /// each day's average goes into its own row, dated that day, the last day of January into January's file
        /// (moved to History on February 1st), and January's average into the year's January row.
        /// </summary>
        [Fact]
        public void KpiMonthAndYearFilesTakeEachDayInItsOwnRow()
        {
            _settings.KpiSettings.IsMontly = true;
            _settings.KpiSettings.IsYearly = true;
            var provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            try
            {
                var device = KpiUnitWhoseReadFails(provider);
                for (DateTime time = new DateTime(2026, 1, 1, 1, 5, 0); time <= new DateTime(2026, 2, 2, 1, 5, 0); time = time.AddHours(time.Hour == 1 ? 22 : 2))
                    SwuSnmpBasedDeviceBaseHelper.UpdateKpiFiles(device.Results, device, time);
            }
            finally
            {
                provider.CleanUp();
            }

            // Two hours of 100 quality in a day: 200 / 24 = 8; the other hours' integrity 0.
            Func<DateTime, string> row = date => "\"" + date.ToString("MM/dd/yyyy") + " 01:00:00.000\",\"0\",\"8\",\"0\"";
            string folder = _settings.KpiSettings.PathOutputFolder + "\\" + Loopback + "\\";
            string[] january = File.ReadAllLines(folder + "History\\" + Loopback + "_month_01-31-2026.csv");
            string[] february = File.ReadAllLines(folder + Loopback + "_month.csv");
            string[] year = File.ReadAllLines(folder + Loopback + "_year.csv");
            for (int day = 1; day <= 31; day++)
                Assert.Equal(row(new DateTime(2026, 1, day)), january[day]);
            Assert.Equal(row(new DateTime(2026, 2, 1)), february[1]);
            Assert.Equal(row(new DateTime(2026, 2, 2)).Replace("\"8\"", "\"0\""), february[2]);
            Assert.Equal(row(new DateTime(2026, 1, 31)), year[1]);
            Assert.Equal(row(new DateTime(2026, 2, 28)).Replace("\"8\"", "\"0\""), year[2]);
        }

        /// <summary>
        /// J: the KPI day files, the unit's and the aggregate's, written at 00:05 (as KpiManager writes them): the hour
        /// that ended at midnight is the day's last row, dated the day that ended.
        /// </summary>
        [Fact]
        public void KpiDayFilesDateTheHourEndingAtMidnightOnItsDay()
        {
            var provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            try
            {
                var device = KpiUnitWhoseReadFails(provider);
                foreach (DateTime time in new[] { new DateTime(2026, 1, 1, 1, 5, 0), new DateTime(2026, 1, 2, 0, 5, 0) })
                {
                    SwuSnmpBasedDeviceBaseHelper.UpdateKpiFiles(device.Results, device, time);
                    SwuSnmpBasedDeviceBaseHelper.UpdateAggregateKpiFiles(new List<IKpiData> { device.KpiData }, time);
                }
            }
            finally
            {
                provider.CleanUp();
            }

            string kpi = _settings.KpiSettings.PathOutputFolder;
            string lastHour = "\"" + new DateTime(2026, 1, 1).ToString("MM/dd/yyyy") + " 24:00:00.000\",\"0\",\"100\",\"100\"";
            Assert.Equal(lastHour, File.ReadAllLines(kpi + "\\" + Loopback + "\\" + Loopback + "_day.csv")[24]);
            Assert.Equal(lastHour, File.ReadAllLines(kpi + "\\aggregate\\aggregate_day.csv")[24]);
        }

        /// <summary>
        /// J: the periodic run finds the unit over SNMP, reads its inventory and backs it up over FTP. Its
        /// XML inventory goes through WPF value converters (PeriodicLoggingHelper.AddInventoryData), which
        /// do not load here: the XML step is the next test.
        /// </summary>
        [Fact]
        public void PeriodicLoggingBacksTheUnitUp()
        {
            StartUnitAndFlashDisk();
            WriteJob("inapi.json.backup", "periodicBackup");
            var finished = new ManualResetEvent(false);
            var logger = IoC.Get<IToolAccess>().PeriodicLogger;
            logger.OnTaskFinished += () => finished.Set();

            logger.StartLoggingProcess();

            Assert.True(finished.WaitOne(TimeSpan.FromSeconds(60)), "logging finished");
            logger.Cleanup();
            Assert.Single(Directory.GetFiles(_settings.PeriodicLoggingSettings.BackupOutputFolder, "127.0.0.1_*.backup"));
        }

        /// <summary>
        /// J: a unit's periodic log: its configuration file is read against the preserved sections and
        /// written with its inventory as XML (the step of each unit in PeriodicLoggingManager).
        /// </summary>
        [Fact]
        public void PeriodicLogWritesTheUnitsXml()
        {
            string ini = Path.Combine(_dir, "device.ini");
            File.WriteAllText(ini, "[WirelessParameters]\r\nWirelessParameters.AntennaGain=16|17;\r\nNotPreserved.Value=1;\r\n");
            var helper = new RW_ToolsDALImpl.Helpers.PeriodicLoggingHelper();
            var data = new WmuxDALCommon.PeriodicLoggingData { Ip = Loopback, Configuration = helper.ParseAgainstEcs(ini, out string error) };
            data.SnmpInventory.Add("Ip", Loopback);
            string xml = Path.Combine(_dir, "127.0.0.1.xml");

            Assert.True(helper.WriteToFile(new List<IPeriodicLoggingData> { data }, xml));

            var root = System.Xml.Linq.XDocument.Load(xml).Root;
            Assert.Equal(Loopback, root.Element("Inventory").Element("Ip").Element("value").Value);
            Assert.Equal(new[] { "16", "17" }, root.Element("Configuration").Element("WirelessParameters.AntennaGain").Elements("value").Select(v => v.Value));
            Assert.Null(root.Element("Configuration").Element("NotPreserved.Value"));
        }

        /// <summary>
        /// The unit: an HSU (its product id as the tools' detection reads it) on 127.0.0.1:161, with the
        /// agent version and software release that a unit reports; its flash disk is the FTPS server's folder.
        /// </summary>
        private void StartUnitAndFlashDisk()
        {
            _unit = new UnitAgent(new UnitOptions { Port = 161, MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"), Product = "oduHSUIntegratedAntenna" });
            _unit.Set("sysName", "unit-one");
            _unit.Set("MajorAgentVersion", "31");
            _unit.Set("MinorAgentversion", "90");
            _unit.Set("SwRevision", "4.9.35_b100_Jan 01 2024");
            _unit.Start();

            _ftps = new FtpsServerWrapper();
            _services[typeof(FtpsServerWrapper)] = _ftps;
            bool started = false;
            string error = "no callback";
            _ftps.StartServer((ok, msg) => { started = ok; error = msg; }, CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD, 1, Loopback);
            Assert.True(started, error);
            string flashDisk = Path.Combine(DefaultSettings.Settings.SwuFolderPath, "flashDisk", "HighLink");
            foreach (string file in new[] { "Bin/oduComp", "CFG/cfg.ini", "MNG/MibLnk.txt", "Config/Defaults/defaults.ini" })
            {
                string path = Path.Combine(flashDisk, file);
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                File.WriteAllText(path, "unit " + file);
            }
            Directory.CreateDirectory(Path.Combine(flashDisk, "Config", "Odu"));
            File.WriteAllText(Path.Combine(flashDisk, "Config", "Odu", "device.ini"),
                "[WirelessParameters]\r\nWirelessParameters.AntennaGain=16|17;\r\nNotPreserved.Value=1;\r\n");
        }

        /// <summary>A job file with the unit, DES-encrypted as the web launch leaves it.</summary>
        private static void WriteJob(string name, string feature)
        {
            string json = "{\"version\":\"v1\",\"feature\":\"" + feature + "\",\"devicesAccess\":[{\"deviceType\":\"su\",\"ip\":\"" + Loopback +
                          "\",\"port\":\"161\",\"protocol\":\"snmpV1\",\"readCommunity\":\"public\",\"writeCommunity\":\"private\",\"authType\":\"MD5\",\"encryptType\":\"DES\"}]}";
            Directory.CreateDirectory(GlobalConsts.NmsTempFolderRnmsPath);
            string path = GlobalConsts.NmsTempFolderRnmsPath + name;
            string key = GlobalMethods.GetAppSettingsKey("mdapi");
            if (name.EndsWith(".backup"))
            {
                File.WriteAllText(path, DesCrypto.Encrypt(json, key));   // read as text (ScheduledBackupManager)
                return;
            }
            File.WriteAllText(path + ".plain", json);
            DesCrypto.EncryptFile(path + ".plain", path, key);   // read as a file (KpiManager)
            File.Delete(path + ".plain");
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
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

        private sealed class LaunchRecorder : ToolsActService.Iface
        {
            public readonly AutoResetEvent Received = new AutoResetEvent(false);
            public StarterParams Params;

            public void ShowApplication(StarterParams starterParams)
            {
                Params = starterParams;
                Received.Set();
            }
        }
    }
}
