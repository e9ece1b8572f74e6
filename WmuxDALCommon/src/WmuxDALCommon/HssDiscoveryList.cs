using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class HssDiscoveryList : CTableDataList<IHssDiscoveryItem>
    {
        /// <summary>
        /// The delimiter is passed on and becomes HssDiscoveryItem's shared delimiter.
        /// </summary>
        public override string GetTitle(string delimeter = "\t")
        {
            return HssDiscoveryItem.GenerateHeader(delimeter);
        }
    }
}
