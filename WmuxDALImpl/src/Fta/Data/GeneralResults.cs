namespace WmuxDALImpl.Fta.Data
{
    using System;
    using System.Xml.Serialization;
    using WmuxDALIntefaces.Fta.Data;

    /// <summary>
    /// General Results
    /// </summary>
    public class GeneralResults
    {
        /// <summary>
        /// Project ID
        /// </summary>
        public int ProjectID { get; set; }

        /// <summary>
        /// Interface Version
        /// </summary>
        public long InterfaceVersion { get; set; }

        /// <summary>
        /// Working Order ID
        /// </summary>
        public int WorkingOrderID { get; set; }

        /// <summary>
        /// Current Date time
        /// </summary>
        public string Date { get; set; }

        /// <summary>
        /// Host Name, Serial Number of Radio Modem in HSU
        /// </summary>
        public string HostName { get; set; }

        /// <summary>
        /// Gets or sets Latitude.
        /// </summary>
        [XmlElement(ElementName = "TestLat")]
        public double Latitude { get; set; }

        /// <summary>
        /// Gets or sets Longitude.
        /// </summary>
        [XmlElement(ElementName = "TestLon")]
        public double Longitude { get; set; }

        /// <summary>
        /// Gets or sets Altitude.
        /// </summary>
        [XmlElement(ElementName = "TestHeight")]
        public double Altitude { get; set; }
    }
}
