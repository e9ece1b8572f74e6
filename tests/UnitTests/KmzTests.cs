/*
 * Tests the KMZ export by loading the "wmuxkmz" assembly by name, creating an instance of its
 * first IKmzFileCreator type and feeding it monitor files written into a per-test temporary
 * folder. One test expects a .kmz next to the input with one Placemark per row that has
 * coordinates; the other expects error text and no file. The constructor creates the folder and
 * Dispose deletes it recursively.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using WmuxDALIntefaces;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The KMZ export as the "Generate KMZ" dialog (016) reaches it: 004's bootstrapper loads the assembly
    /// "wmuxkmz" by name and creates its first IKmzFileCreator type; the input is a monitor file as 009's
    /// MonitorFileHelperBase writes it (tab-separated, the header ending in a tab, GPS cells empty
    /// without a fix).
    /// </summary>
    public class KmzTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own folder; the "N"
        /// format gives 32 hex digits without hyphens.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "KmzTests" + Guid.NewGuid().ToString("N"));

        public KmzTests()
        {
            Directory.CreateDirectory(_folder);
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private static IKmzFileCreator Creator()
        {
            // As PelveTroBootstrapper.CreateRelevantAssemblyType<IKmzFileCreator>.
            var assembly = Assembly.Load(new AssemblyName("wmuxkmz"));
            // First throws InvalidOperationException if the assembly has no type implementing the
            // interface.
            var type = assembly.GetTypes().First(b => typeof(IKmzFileCreator).IsAssignableFrom(b));
            return (IKmzFileCreator)Activator.CreateInstance(type);
        }

        [Fact]
        public void MonitorFileBecomesKmzWithOnePlacemarkPerLocatedRow()
        {
            string input = Path.Combine(_folder, "Monitor.txt");
            // Of the four data rows, the second has empty GPS cells, so three placemarks are
            // expected.
            File.WriteAllLines(input, new[]
            {
                "Gen Date Time\tIP Address\tGPS Time\tLatitude\tLongitude\tAltitude [m]\t",
                "15/12/2026 10:00:00\t127.0.0.1\t10:00:00\t51.47885\t-0.00144\t12",
                "15/12/2026 10:00:01\t127.0.0.1\t\t\t\t",
                "15/12/2026 10:00:02\t127.0.0.1\t10:00:02\t51.47890\t-0.00150\t12",
                "15/12/2026 10:00:03\t127.0.0.1\t10:00:03\t51.47895\t-0.00156\t13"
            });

            string kmz = Creator().CreateKmz(input, _folder);

            Assert.Equal(Path.Combine(_folder, "Monitor.kmz"), kmz);
            using (var zip = ZipFile.OpenRead(kmz))
            using (var kml = zip.GetEntry("doc.kml").Open())
            {
                // Matching on LocalName ignores the KML namespace on the elements.
                var placemarks = XDocument.Load(kml).Descendants().Where(e => e.Name.LocalName == "Placemark").ToList();
                Assert.Equal(3, placemarks.Count);
                // KML writes coordinates as longitude then latitude, so the first row's cells
                // appear reversed.
                Assert.Contains("-0.00144,51.47885", placemarks[0].Value);
            }
        }

        [Fact]
        public void FileWithoutCoordinatesReturnsTheErrorText()
        {
            string input = Path.Combine(_folder, "Survey.txt");
            // Comma-separated with empty coordinate cells, so no row yields a position; CreateKmz
            // returns a message rather than throwing.
            File.WriteAllLines(input, new[] { "Gen Date Time,IP Address,Latitude,Longitude,", "15/12/2026 10:00:00,127.0.0.1,," });

            Assert.StartsWith("No Latitude and Longitude values found in", Creator().CreateKmz(input, _folder));
            Assert.False(File.Exists(Path.Combine(_folder, "Survey.kmz")));
        }
    }
}
