/*
 * Tests the parts of the data-access library that run without a device: licence-key file parsing
 * and activation, the performance table title, the encrypted mobility settings file, the
 * bulk-configuration validators, the field tool's shared data and working orders, the RADIUS token
 * file, the update check over HTTP, and the polling timer. Private members are reached through
 * Invoke, which searches the type and its base types by reflection. Files written to the temp
 * folder or beside the assembly are deleted or restored in finally blocks. The update check talks
 * to a one-request HTTP server on a loopback port, run on a background thread.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALImpl.BulkConfig;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALImpl.Classes.Managers;
using WmuxDALImpl.Fta;
using WmuxDALImpl.Fta.Data;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 009 WmuxDALImpl (built into WmuxDALCommon): the jobs of shared/parts/009.md §2 that run
    /// without a unit on SNMP. The data-layer jobs against the SNMP unit stand-in follow with 012's adapter.
    /// </summary>
    public class DalImplTests
    {
        /// <summary>
        /// The test's copied files, such as Files\radius.dat, are looked up under this folder.
        /// </summary>
        private static string OutputDir { get { return AppDomain.CurrentDomain.BaseDirectory; } }

        // ---- licence-key activation from a key file ----

        [Fact]
        public void LicenceKeyFileLinesBecomeKeysAndUnknownSerialsAreReportedNotApplied()
        {
            // A fresh name per run keeps repeated or parallel runs from sharing one file.
            string path = Path.Combine(Path.GetTempPath(), "keys-" + Guid.NewGuid().ToString("N") + ".txt");
            // The asserts expect only the tab-separated Key lines to yield keys, with SN100's two
            // keys kept in file order and the untabbed line contributing nothing.
            File.WriteAllLines(path, new[] { "Key\tSN100\tAAAA-1111", "comment line", "Key\tSN100\tBBBB-2222", "Key\tSN200\tCCCC-3333" });
            try
            {
                // The data layer's own parser and activation loop; no device is managed, so no SNMP is sent.
                object layer = FormatterServices.GetUninitializedObject(typeof(SyncDataLayer<object>));
                // Slots 1 and 2 are out parameters; reflection writes them back into this array,
                // so args[1] holds the dictionary after the call.
                var args = new object[] { path, null, null };
                Assert.True((bool)Invoke(layer, "TryParseLicenseKeyFile", args));
                var serialsKeys = (Dictionary<string, List<string>>)args[1];
                Assert.Equal(new[] { "AAAA-1111", "BBBB-2222" }, serialsKeys["SN100"]);
                Assert.Equal(new[] { "CCCC-3333" }, serialsKeys["SN200"]);

                // With an empty device list no serial matches a managed unit, so every key takes
                // the unknown-serial path.
                object deviceKeys = Invoke(layer, "BuildDeviceKeysList", new List<IDevice>(), serialsKeys);
                var results = new List<IActivationData>();
                IList<IActivationData> reported = null;
                Invoke(layer, "ActivateDevices", deviceKeys, results,
                    new Action<AsyncResponceEventArgs<IList<IActivationData>>>(r => reported = r.Responce));
                // 3 = the two keys for SN100 plus the one for SN200.
                Assert.Equal(3, reported.Count);
                Assert.All(reported, a => { Assert.Equal("Not Applied", a.Status); Assert.False(a.IsActivated); });
                Assert.Equal("CCCC-3333", reported.Single(a => a.Serial == "SN200").Key);
            }
            finally { File.Delete(path); }
        }

        // ---- performance-monitor table written to a file ----

        [Fact]
        public void PerformanceTableTitleHasAColumnForEveryFieldOfARow()
        {
            // Only the date is set; the other fields keep their defaults, which is enough because
            // only columns are counted.
            var row = new BasicPerfData { DateAndTime = "01/02/2024 10:15" };
            string title = new CBasicPerfDataList().GetTitle(";");
            Assert.StartsWith("Integrity;Date & Time;UAS;", title);
            // A field added to the row's raw string but not to the title, or the reverse, makes
            // these counts differ.
            Assert.Equal(row.ToRawString(";").Split(';').Length, title.Split(';').Length);
        }

        // ---- mobility settings file (AES-encrypted) ----

        [Fact]
        public void MobilitySettingsFileRoundTripsThroughTheEncryptedFile()
        {
            string path = Path.Combine(Path.GetTempPath(), "mobility-" + Guid.NewGuid().ToString("N") + ".dat");
            try
            {
                new MobilitySettings { Revision = 7, MajorAgentVersion = 4, MinorAgentVersion = 6, TargetRelease = "4.6.5" }.WriteToEncryptedFile(path);
                // The release string must not appear in the raw file text.
                Assert.DoesNotContain("4.6.5", File.ReadAllText(path));
                var read = MobilitySettings.ReadObjectFromEncryptedFile(path);
                Assert.Equal(7, read.Revision);
                Assert.Equal("4.6.5", read.TargetRelease);
            }
            finally { File.Delete(path); }
        }

        // ---- bulk configuration rules ----

        [Fact]
        public void BulkConfigurationRulesCheckLengthRangeAndAddress()
        {
            // "short" has 5 characters, under the minimum of 8, so the too-short message formatted
            // with 8 is expected.
            var sectorId = new StringLengthValidation(8, 24);
            sectorId.Validate("short");
            Assert.Equal(string.Format(Validator.VALUE_IS_TOO_SHORT, 8), sectorId.ErrorDescription);

            var vlan = new IntValueValidation(0, 4094);
            vlan.Validate("5000");
            // 5000 is above 4094, so the greater message formatted with the maximum is expected.
            Assert.Equal(string.Format(Validator.VALUE_IS_GREATER, 4094), vlan.ErrorDescription);
            // A separate validator checks a value inside 0..4094 and must leave no error text.
            var vlanOk = new IntValueValidation(0, 4094);
            vlanOk.Validate("100");
            Assert.True(string.IsNullOrEmpty(vlanOk.ErrorDescription));

            var ip = new IpAddressValidation();
            // The last octet, 300, is above 255.
            ip.Validate("10.0.0.300");
            Assert.False(string.IsNullOrEmpty(ip.ErrorDescription));
            var empty = new EmptyValueValidation();
            // A single space must be reported as empty, so whitespace-only input is rejected.
            empty.Validate(" ");
            Assert.Equal(Validator.VALUE_IS_EMPTY, empty.ErrorDescription);
        }

        // ---- the field tool's shared data and working orders ----

        [Fact]
        public void FieldToolKeepsItsFoldersStatesAndDownloadedOrders()
        {
            // ProjectId 12 becomes the leading "12_" of the output-file suffix checked below.
            var shared = new FtaSharedDataService { ProjectId = 12 };
            var states = new List<ConnectionToDeviceErrors>();
            shared.ConnectionToDeviceStateChanged += states.Add;
            // The upper-case connection constant must map to the Connected state.
            shared.UpdateDeviceConnectionState(ConnectionStates.CONNECTED);
            shared.ConnectionToDeviceErrorState = ConnectionToDeviceErrors.NoResponce;
            Assert.Equal(ConnectionStates.Connected, shared.DeviceConnectionState);
            // Assert.Single proves exactly one error-state event was raised across both calls,
            // carrying NoResponce.
            Assert.Equal((int)ConnectionToDeviceErrors.NoResponce, (int)Assert.Single(states));
            Assert.StartsWith(shared.FtaRootDirPath, shared.ResultsPath);
            Assert.StartsWith("12_0_", shared.GetOutputFileSuffix());

            // One site-walk and two commissioning orders make the 3 that the download must report.
            var orders = new WorkingOrdersCollection(new ProjectWorkingOrders
            {
                SiteWalkWorkingOrders = new List<WorkingOrder> { new WorkingOrder() },
                CommissioningWorkingOrders = new List<WorkingOrder> { new WorkingOrder(), new WorkingOrder() }
            });
            List<IWorkingOrderData> done = null;
            orders.DownloadWorkingOrdersDone += l => done = l;
            // done is read straight after this call with no wait, so the event must fire before it
            // returns.
            orders.StartDownloadWorkingOrders(null);
            Assert.Equal(3, done.Count);
            orders.StartResetingWorkingOrder();
            Assert.Empty(orders.WorkingOrdersList);
        }

        // ---- RADIUS token file (Files\radius.dat beside the program) ----

        [Fact]
        public void RadiusTokenIsStoredWithItsChecksumAndReadBack()
        {
            // The helper keeps the file beside its own assembly, which the test runner may have copied elsewhere.
            string files = Path.Combine(Path.GetDirectoryName(typeof(RadiusTokenFileHelper).Assembly.Location), "Files");
            Directory.CreateDirectory(files);
            // Both Files folders are created up front so neither path is missing when the helper
            // runs.
            Directory.CreateDirectory(Path.Combine(GlobalConsts.NmsTempFolderPath, "Files"));
            string shipped = Path.Combine(OutputDir, "Files", "radius.dat");
            string used = Path.Combine(files, "radius.dat");
            // The shipped bytes are kept so the finally block can undo the save below.
            byte[] original = File.ReadAllBytes(shipped);
            File.WriteAllBytes(used, original);
            try
            {
                var helper = new RadiusTokenFileHelper();
                Assert.Equal("0000000000000000", helper.GetTokenLineFromFile()); // the shipped file reads with the configured key
                Assert.Equal("ABCDEFGHIJKLMNOP" + "10", helper.SaveTokenLineToFile("ABCDEFGHIJKLMNOP")); // XOR of the letters is 0x10
                // A second helper reading the same value shows the token reached the file, not
                // only the first helper's memory.
                Assert.Equal("ABCDEFGHIJKLMNOP", new RadiusTokenFileHelper().GetTokenLineFromFile());
            }
            finally
            {
                // Restoring the shipped bytes lets the next run read the original token again.
                File.WriteAllBytes(used, original);
            }
        }

        // ---- check for updates ----

        [Fact]
        public void CheckForUpdatesPostsTheUnitValuesAndReadsTheServerAnswer()
        {
            // Port 0 lets the system pick a free port, which is read back on the next line.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            string posted = null;
            var server = new Thread(() =>
            {
                try
                {
                using (TcpClient client = listener.AcceptTcpClient())
                using (NetworkStream stream = client.GetStream())
                {
                    var reader = new StreamReader(stream);
                    int length = 0;
                    string line;
                    // Headers run until the blank line; "Content-Length:" is 15 characters, so
                    // Substring(15) leaves the number.
                    while (!string.IsNullOrEmpty(line = reader.ReadLine()))
                        if (line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase))
                            length = int.Parse(line.Substring(15).Trim());
                    // The body is read by its declared length because it may not end in a newline
                    // that ReadLine would wait for.
                    var body = new char[length];
                    reader.ReadBlock(body, 0, length);
                    posted = new string(body);
                    // key=value lines that the manager is expected to parse into its answer
                    // dictionary.
                    string content = "LatestManager=9.9\r\nLatestManagerURL=http://127.0.0.1/get\r\n";
                    var answer = System.Text.Encoding.ASCII.GetBytes(
                        "HTTP/1.1 200 OK\r\nContent-Length: " + content.Length +
                        "\r\nConnection: close\r\n\r\n" + content);
                    stream.Write(answer, 0, answer.Length);
                }
                }
                catch (Exception e) { posted = "server failed: " + e.Message; } // an exception here would end the test process
            });
            // The thread starts before the request is sent, so AcceptTcpClient is already waiting.
            server.Start();
            // DefaultWebProxy is process-wide, so it is saved here and restored in finally.
            IWebProxy proxy = WebRequest.DefaultWebProxy;
            WebRequest.DefaultWebProxy = null; // straight to this machine, whatever proxy the environment names
            try
            {
                // The manager's own POST and answer reading (IsAddressValid); the runtime settings that
                // would take the new address are a WPF-typed interface, so none is given here.
                var manager = new WebUpdatesManager();
                // UpdatesArgument is not public, so it is found by name and built through its
                // non-public constructor.
                Type argumentType = typeof(WebUpdatesManager).Assembly.GetType("WmuxDALImpl.UpdatesArgument");
                // The manager fills {0} with "connect", as the posted-body assert below shows.
                object argument = Activator.CreateInstance(argumentType, BindingFlags.NonPublic | BindingFlags.Instance, null,
                    new object[] { "http://127.0.0.1:" + port + "/updates", "mode={0}&device=HBS", true }, null);

                Assert.True((bool)Invoke(manager, "IsAddressValid", argument));
                // Waits up to 10 s for the server thread, so posted is set before it is compared.
                Assert.True(server.Join(10000));
                Assert.Equal("mode=connect&device=HBS", posted);
                // The parsed answer has no public accessor and is read from the private field.
                var answer = (Dictionary<string, string>)typeof(WebUpdatesManager)
                    .GetField("_responceDataList", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(manager);
                Assert.Equal("9.9", answer["LatestManager"]);
                Assert.Equal("http://127.0.0.1/get", answer["LatestManagerURL"]);
            }
            finally { listener.Stop(); WebRequest.DefaultWebProxy = proxy; }
        }

        // ---- the polling scheduler ----

        [Fact]
        public void SchedulerFiresAContinuousReservationUntilItIsUnregistered()
        {
            // The timer ticks every 20 ms, and the reservation asks for the same period.
            var timer = new TimerComponent(20);
            int fired = 0;
            object given = null;
            // Set on the second call, so the test waits for repeated firing rather than a single
            // one.
            var twice = new ManualResetEvent(false);
            timer.Register("poll", "data", 20, TimerModes.Continuous, d =>
            {
                given = d;
                // The callback runs off the test thread, so the count is raised atomically.
                if (Interlocked.Increment(ref fired) == 2) twice.Set();
            });
            Assert.True(twice.WaitOne(5000));
            Assert.Equal("data", given);
            // The first removal succeeds; the second returns false because the name is no longer
            // registered.
            Assert.True(timer.Unregister("poll"));
            Assert.False(timer.Unregister("poll"));
            // Stops the timer thread so it does not outlive the test.
            timer.Stop();
        }

        // ---- helpers ----

        private static object Invoke(object target, string method, params object[] args)
        {
            // With DeclaredOnly each type is searched on its own, which finds private methods
            // declared on base classes that a lookup on the derived type would miss.
            Type type = target.GetType();
            while (type != null)
            {
                MethodInfo info = type.GetMethod(method, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly);
                if (info != null)
                {
                    // The method's own exception is rethrown instead of the reflection wrapper, so
                    // asserts and test output show the real failure.
                    try { return info.Invoke(target, args); }
                    catch (TargetInvocationException e) { throw e.InnerException; }
                }
                type = type.BaseType;
            }
            // Reached only when no type in the chain declares the method.
            throw new MissingMethodException(target.GetType().Name, method);
        }
    }
}
