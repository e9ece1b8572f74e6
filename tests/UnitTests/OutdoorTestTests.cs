/*
 * Checks the alignment program against a telnet unit server. The first test runs the program's
 * Main in this process against a server on a system-chosen port. It then reads the CSV tables
 * written under the user's Personal folder, in a folder named by a unique test id. The second test
 * starts the program as a child process with its home variables set to a temporary folder and
 * points it at a port where nothing listens. It then expects exactly one marker file there.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using TelnetUnit;
using Xunit;

namespace UnitTests
{
    /// <summary>002 OutdoorTest (AlignmentDebugInfo.exe) against the telnet stand-in of a radio unit.</summary>
    public class OutdoorTestTests
    {
        /// <summary>
        /// The six CSV files that each run folder must contain.
        /// </summary>
        private static readonly string[] Tables = { "TableProperties", "PeaksTable", "ThroughputTable", "RssMedianTableReadable", "RssMedianTable", "RssTable" };

        [Fact]
        public void WritesCsvTablesFromTheUnitsValues()
        {
            // A fresh id per run makes the folder new, so Single below finds exactly the run this
            // test made.
            string testId = "T1_" + Guid.NewGuid().ToString("N");
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AlignmentDebugInfo", "AntennaAlignment_" + testId);
            using (UnitServer unit = new UnitServer(0, UnitServer.DefaultPassword))
            {
                unit.Tables.Attributes["46336,1635"] = 4; // peaks the unit reports
                unit.Tables.Scan();
                unit.Start();
                try
                {
                    // The first argument is host:port of the unit server and the second is the
                    // test id that names the folder.
                    OutdoorTest.Program.Main(new[] { "127.0.0.1:" + unit.Port, testId });

                    string run = Directory.GetDirectories(folder).Single();
                    Assert.EndsWith("_12_deg", run); // angle attribute 46336,1620
                    foreach (string table in Tables)
                        Assert.True(File.Exists(Path.Combine(run, table + ".csv")), table);
                    Assert.Contains(",20,40,5800,4,3,6,3,10,12,", File.ReadAllLines(Path.Combine(run, "TableProperties.csv"))[1]);
                    // Four peak rows, matching the attribute set above, plus two further lines.
                    Assert.Equal(2 + 4, File.ReadAllLines(Path.Combine(run, "PeaksTable.csv")).Length);
                    // Exactly one throughput row may end with YES.
                    Assert.Single(File.ReadAllLines(Path.Combine(run, "ThroughputTable.csv")), l => l.EndsWith(",YES"));
                    // The raw RSS rows step through the HBS angles: 21 of them at the resolution of 3.
                    Assert.Equal(21, File.ReadAllLines(Path.Combine(run, "RssTable.csv")).Skip(1).Select(l => l.Split(',')[2]).Distinct().Count());
                }
                finally
                {
                    if (Directory.Exists(folder))
                        Directory.Delete(folder, true);
                }
            }
        }

        [Fact]
        public void NoUnitListeningWritesNoTables()
        {
            // Binding port 0 lets the system pick a free port. Stopping the listener leaves
            // nothing answering there.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int freePort = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            // Its own process and home folder: this path ends the program after writing its
            // "\NoTelnetConnection.csv" marker into the test's folder. Without MONO_IOMAP the
            // backslash stays part of the file's name.
            string home = Path.Combine(Path.GetTempPath(), "OutdoorTest_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(home);
            try
            {
                string exe = typeof(OutdoorTest.Program).Assembly.Location;
                // Mono.Runtime exists only under Mono. There the assembly is started through the
                // mono command, with the quoted path as its first argument.
                bool mono = Type.GetType("Mono.Runtime") != null;
                ProcessStartInfo start = new ProcessStartInfo(mono ? "mono" : exe, (mono ? "\"" + exe + "\" " : "") + "127.0.0.1:" + freePort + " T1")
                {
                    UseShellExecute = false,
                    WorkingDirectory = home,
                };
                // Both home variables point at the temporary folder so the child's per-user
                // folders resolve inside it, wherever the runtime reads them.
                start.EnvironmentVariables["HOME"] = home;
                start.EnvironmentVariables["USERPROFILE"] = home;
                start.EnvironmentVariables.Remove("MONO_IOMAP");
                using (Process run = Process.Start(start))
                {
                    // The program must end within 60 seconds and exit with 0 even though the
                    // connection fails.
                    Assert.True(run.WaitForExit(60000));
                    Assert.Equal(0, run.ExitCode);
                }
                string folder = Path.Combine(home, "AlignmentDebugInfo", "AntennaAlignment_T1");
                // Exactly one file may exist anywhere under the test's folder, and its name must
                // end with the marker name.
                Assert.EndsWith("NoTelnetConnection.csv", Assert.Single(Directory.GetFiles(folder, "*", SearchOption.AllDirectories)));
            }
            finally
            {
                Directory.Delete(home, true);
            }
        }
    }
}
