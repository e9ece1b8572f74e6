/*
 * CPE product data: the MP product fields plus AirMacAddressInBts, with a Clone that also copies
 * that field.
 */
namespace WmuxDALCommon
{
    using WmuxDALIntefaces;

    public class ProductDataCpe : ProductDataMp, IProductDataCpe
    {
        public string AirMacAddressInBts { get; set; }

        /// <summary>
        /// Because of new, this hides ProductDataMp.Clone, so a call through a ProductDataMp-typed
        /// variable runs the base copy without AirMacAddressInBts. CpuId and SfpProperties are not
        /// copied here either.
        /// </summary>
        public new IProductDataMp Clone()
        {
            IProductDataCpe p = new ProductDataCpe
            {
                ProductName = ProductName,
                HwVersion = HwVersion,
                SwVersion = SwVersion,
                MacAddress = MacAddress,
                SerialNumber = SerialNumber,
                EthMacAddress = EthMacAddress,
                IsMobilityEnabled = IsMobilityEnabled,
                AirMacAddressInBts = AirMacAddressInBts,
                AggregateCapacity = AggregateCapacity,
                RadioRevision = RadioRevision,
                TcLicenseEnabled = TcLicenseEnabled,
                SynceLicenseEnabled = SynceLicenseEnabled,
                AntennaDescription = AntennaDescription,
            };
            return p;
        }
    }
}
