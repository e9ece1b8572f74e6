/*
 * Product data for MP devices, adding the Ethernet MAC, radio revision, CPU id, license flags and
 * SFP details to the base. SfpSupported is derived from SfpProperties, which the constructor sets
 * to an empty string.
 */
namespace WmuxDALCommon
{
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    public class ProductDataMp : ProductData, IProductDataMp
    {
        string _sfpProperties;

        public string EthMacAddress { get; set; }
        public string RadioRevision { get; set; }
        public GlobalConsts.eCPUId CpuId { get; set; }
        public bool IsMobilityEnabled { get; set; }
        public bool TcLicenseEnabled { get; set; }
        public bool SynceLicenseEnabled { get; set; }
        public string SfpProperties
        {
            get { return _sfpProperties; }
            set
            {
                _sfpProperties = value;
                NotifyOfPropertyChange(() => SfpProperties);
            }
        }
        public bool SfpSupported
        {
            get
            {
                // The text is lower-cased first, so only a value equal to "not supported" in any
                // letter case gives false. The empty default gives true, and a null value makes
                // ToLower throw NullReferenceException.
                return !SfpProperties.ToLower().Equals("not supported");
            }
        }

        public ProductDataMp()
        {
            SfpProperties = string.Empty;
        }

        /// <summary>
        /// CpuId, SfpProperties, the version numbers, ProductId, the licenses and some base fields
        /// are not copied. The clone starts with empty SfpProperties, so its SfpSupported is true.
        /// </summary>
        public IProductDataMp Clone()
        {
            IProductDataMp p = new ProductDataMp
            {
                ProductName = ProductName,
                HwVersion = HwVersion,
                SwVersion = SwVersion,
                MacAddress = MacAddress,
                SerialNumber = SerialNumber,
                AggregateCapacity = AggregateCapacity,
                EthMacAddress = EthMacAddress,
                IsMobilityEnabled = IsMobilityEnabled,
                RadioRevision = RadioRevision,
                TcLicenseEnabled = TcLicenseEnabled,
                SynceLicenseEnabled = SynceLicenseEnabled,
                AntennaDescription = AntennaDescription,
            };
            return p; 
        }
    }
}
