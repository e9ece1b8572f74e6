/*
 * Abstract base model for a product's identity data. ProductName, SerialNumber, SwVersion,
 * AggregateCapacity and Licenses raise a change notification through the LogoFX Model base when
 * set; the other properties are plain auto-properties that notify no one. Licenses builds its list
 * lazily.
 */
namespace WmuxDALCommon
{
    using System.Collections.Generic;
    using LogoFX.Data;
    using WmuxDALIntefaces;

    public abstract class ProductData : Model
    {
        string _productName;
        string _serialNumber;
        string _swVersion;
        string _aggregateCapacity;
        
        /// <summary>
        /// Stays null until the Licenses getter first runs; assigning this field directly raises no
        /// change notification.
        /// </summary>
        public List<LicenseKeyRow> _licenses;

        public int MajorVersion { get; set; }
        public int MinorVersion { get; set; }
        public string ProductId { get; set; }
        public string MacAddress { get; set; }
        public string HwVersion { get; set; }
        
        public string SwVersion 
        {
            get { return _swVersion; }
            set
            {
                _swVersion = value;
                // The field is stored before the notification, so listeners that read SwVersion
                // see the new value.
                OnPropertyChanged(() => SwVersion);
            }
        }

        public string SerialNumber 
        {
            get { return _serialNumber; }
            set
            {
                _serialNumber = value;
                OnPropertyChanged(() => SerialNumber);
            }
        }

        public string ProductName
        {
            get { return _productName; }
            set 
            {
                _productName = value;
                OnPropertyChanged(() => ProductName);
            }
        }

        public bool IsHighResolution { get; set; }
        public string AggregateCapacity 
        {
            get { return _aggregateCapacity; }
            set
            {
                _aggregateCapacity = value;
                OnPropertyChanged(() => AggregateCapacity);
            }
        }

        public string AntennaDescription { get; set; }

        public List<LicenseKeyRow> Licenses { 
            get
            {
                // The getter never returns null. A null list, including one set through the
                // setter, is replaced by a new empty list on the next read, and that replacement
                // raises no notification.
                if (_licenses == null)
                {
                   return  _licenses = new List<LicenseKeyRow>();
                }
                return _licenses;
            }
            set
            {
                _licenses = value;
                OnPropertyChanged(() => Licenses);
            }
        }

        public string ProductType
        {
            get;
            set;
        }
    }
}
