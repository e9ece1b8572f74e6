/*
 * Holds one working order's small-cell and donor sites, frequency band, channel bandwidth and
 * required throughput. The XmlElement attributes map short serialized tags onto these properties.
 */
using System.Xml.Serialization;
using WmuxDALIntefaces.Fta.Data;
namespace WmuxDALImpl.Fta.Data
{
    public class WorkingOrder: IWorkingOrder
    {
        public int ID { get; set; }
        public bool ResultsExist { get; set; }
        
        public string SmallCellName { get; set; }
        public string SmallCellAddress { get; set; }
        
        [XmlElement(ElementName = "SmallCellLat")]
        public double SmallCellLatitude { get; set; }

        [XmlElement(ElementName = "SmallCellLon")]
        public double SmallCellLongitude { get; set; }

        [XmlElement(ElementName = "SmallCellHeight")]
        public double SmallCellAltitude { get; set; }

        double _donorLatitude;
        [XmlElement(ElementName = "DonorLat")]
        public double DonorLatitude
        {
            get
            {
                // A stored donor latitude of exactly 0 counts as unset, and the getter then places
                // the donor 0.00005 degrees from the small cell, so a small-cell latitude of 32.1
                // gives 32.10005. XmlSerializer reads the getter, so a saved order carries the
                // derived value rather than 0.
                if (_donorLatitude != 0)
                    return _donorLatitude;
                return SmallCellLatitude + 0.00005;
            }
            set
            {
                _donorLatitude = value;
            }
        }

        double _donorLongitude;
        [XmlElement(ElementName = "DonorLon")]
        public double DonorLongitude
        {
            get
            {
                // Longitude follows the same rule: 0 means unset, and the getter offsets the
                // small-cell longitude by 0.00005.
                if (_donorLongitude != 0)
                    return _donorLongitude;
                return SmallCellLongitude + 0.00005;
            }
            set
            {
                _donorLongitude = value;
            }
        }

        double _donorAltitude;
        [XmlElement(ElementName = "DonorHeight")]
        public double DonorAltitude
        {
            get
            {
                // Altitude has no fallback, so an unset donor height reads as 0.
                return _donorAltitude;
            }
            set
            {
                _donorAltitude = value;
            }
        }

        public string DonorName { get; set; }
        public string DonorAddress { get; set; }

        public int FreqBandID { get; set; }
        public int CBW { get; set; }
        public double RequiredTputUL { get; set; }
        public double RequiredTputDL { get; set; }
    }
}
