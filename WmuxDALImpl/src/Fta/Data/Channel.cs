/*
 * Holds one channel's signal and throughput statistics from a site survey in a form the XML
 * serializer can write. The element constructor copies the values from an ITputChannelData. Values
 * without the "Remote" suffix go to the HSU properties, and the "Remote" values go to the HBS
 * properties. Each side's detailed samples are kept as a MeasuringData.
 */
namespace WmuxDALImpl.Fta.Data
{
    using System.Xml.Serialization;
    using WmuxDALIntefaces.SiteSurveyor;

    [XmlRoot]
    [XmlInclude(typeof(MeasuringData))]
    public class Channel
    {
        /// <summary>
        /// The parameterless constructor is the one the XML serializer uses. It starts both
        /// measurement objects as empty MeasuringData instances so they are not null. The element
        /// constructor does not do this; it copies whatever the source holds.
        /// </summary>
        public Channel()
        {
            this.MeasuringHbs = new MeasuringData();
            this.MeasuringHsu = new MeasuringData();
        }

        public Channel(ITputChannelData element, int testId)
        {
            this.TestID = testId;
            this.Frequency = element.Frequency;
            this.IsSynced = element.IsSync;
            this.MinRssHSU = element.MinRss;
            this.MaxRssHSU = element.MaxRss;
            this.AvgRssHSU = element.AverageRss;
            this.MinRssHBS = element.MinRssRemote;
            this.MaxRssHBS = element.MaxRssRemote;
            this.AvgRssHBS = element.AverageRssRemote;
            this.MinTputHSU = element.MinTput;
            this.MaxTputHSU = element.MaxTput;
            this.AvgTputHSU = element.AverageTput;
            this.MinTputHBS = element.MinTputRemote;
            this.MaxTputHBS = element.MaxTputRemote;
            this.AvgTputHBS = element.AverageTputRemote;
            // The casts go through object because the source exposes interface-typed values. A
            // measurement object that is not actually a MeasuringData throws InvalidCastException
            // here.
            this.MeasuringHbs = (MeasuringData)(object)element.MeasuringHbs;
            this.MeasuringHsu = (MeasuringData)(object)element.MeasuringHsu;
        }

        public int TestID { get; set; }

        public double Frequency { get; set; }

        public bool IsSynced { get; set; }

        public double MinRssHSU { get; set; }

        public double MaxRssHSU { get; set; }

        public double AvgRssHSU { get; set; }

        public double MinRssHBS { get; set; }

        public double MaxRssHBS { get; set; }

        public double AvgRssHBS { get; set; }

        public double MinTputHSU { get; set; }

        public double MaxTputHSU { get; set; }

        public double AvgTputHSU { get; set; }

        public double MinTputHBS { get; set; }

        public double MaxTputHBS { get; set; }

        public double AvgTputHBS { get; set; }

        public MeasuringData MeasuringHbs { get; set; }

        public MeasuringData MeasuringHsu { get; set; }
    }
}
