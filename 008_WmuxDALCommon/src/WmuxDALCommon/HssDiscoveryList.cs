using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class HssDiscoveryList : CTableDataList<IHssDiscoveryItem>
    {
        /// <summary>
        /// The delimiter is passed on, but the header still uses whatever shared delimiter was last
        /// set on HssDiscoveryItem.
        /// </summary>
        public override string GetTitle(string delimeter = "\t")
        {
            return HssDiscoveryItem.GenerateHeader(delimeter);
        }
    }
}
