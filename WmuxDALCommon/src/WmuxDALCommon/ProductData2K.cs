/*
 * Product data for a 2K device. Its Clone copies only the name, hardware and software versions,
 * MAC address and serial number, and every other field starts at its default.
 */
namespace WmuxDALCommon
{
    using WmuxDALIntefaces;

    public class ProductData2K : ProductData, I2KProduct
    {
        public I2KProduct Clone()
        {
            I2KProduct p = new ProductData2K
            {
                ProductName = ProductName,
                HwVersion = HwVersion,
                SwVersion = SwVersion,
                MacAddress = MacAddress,
                SerialNumber = SerialNumber,
            };
            return p;
        }
    }
}
