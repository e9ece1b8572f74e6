// The KMZ export (IKmzFileCreator, 005): turns the program's monitor or site-survey file (a header row
// naming Latitude and Longitude, then one row per reading; tab-separated from the monitor, comma-separated
// from the surveyor) into a KMZ that holds doc.kml with one placemark per row that has coordinates.
using System;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Linq;
using WmuxDALIntefaces;

namespace WmuxKmz
{
    public class KmzFileCreator : IKmzFileCreator
    {
        private static readonly XNamespace Kml = "http://www.opengis.net/kml/2.2";

        /// <summary>
        /// Writes &lt;outputFolderPath&gt;/&lt;input file name&gt;.kmz and returns its path; when the
        /// file holds no coordinates or cannot be read or written, returns the error text instead.
        /// </summary>
        public string CreateKmz(string inputFilePath, string outputFolderPath)
        {
            try
            {
                var lines = File.ReadAllLines(inputFilePath).Where(line => line.Trim().Length > 0).ToList();
                if (lines.Count == 0)
                {
                    return NoCoordinates(inputFilePath);
                }

                var separator = lines[0].Contains('\t') ? '\t' : ',';
                var headers = lines[0].Split(separator).Select(header => header.Trim()).ToList();
                int latitude = headers.IndexOf("Latitude"), longitude = headers.IndexOf("Longitude");
                if (latitude < 0 || longitude < 0)
                {
                    return NoCoordinates(inputFilePath);
                }

                var document = new XElement(Kml + "Document", new XElement(Kml + "name", Path.GetFileName(inputFilePath)));
                foreach (var cells in lines.Skip(1).Select(line => line.Split(separator)))
                {
                    double lat, lon;
                    if (cells.Length <= Math.Max(latitude, longitude) ||
                        !double.TryParse(cells[latitude], NumberStyles.Float, CultureInfo.InvariantCulture, out lat) ||
                        !double.TryParse(cells[longitude], NumberStyles.Float, CultureInfo.InvariantCulture, out lon))
                    {
                        continue;
                    }

                    document.Add(new XElement(Kml + "Placemark",
                        new XElement(Kml + "name", cells[0]),
                        new XElement(Kml + "Point", new XElement(Kml + "coordinates",
                            string.Format(CultureInfo.InvariantCulture, "{0},{1}", lon, lat)))));
                }

                if (!document.Elements(Kml + "Placemark").Any())
                {
                    return NoCoordinates(inputFilePath);
                }

                var kmzPath = Path.Combine(outputFolderPath, Path.GetFileNameWithoutExtension(inputFilePath) + ".kmz");
                using (var zip = new ZipArchive(File.Create(kmzPath), ZipArchiveMode.Create))
                using (var kml = zip.CreateEntry("doc.kml").Open())
                {
                    new XDocument(new XElement(Kml + "kml", document)).Save(kml);
                }
                return kmzPath;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        private static string NoCoordinates(string inputFilePath)
        {
            return "No Latitude and Longitude values found in " + inputFilePath;
        }
    }
}
