using WmuxCommonCS;
using WmuxDALIntefaces;
namespace WmuxDALCommon
{
    /// <summary>
    /// Table list of Ethernet HSC items whose title is the EthernetHsc column header.
    /// </summary>
    public class EthernetHscList: CTableDataList<IEthernetHsc>
    {
        public override string GetTitle(string delimeter = "\t")
        {
            // Calling this also sets the static EthernetHsc.Delimiter used when the rows are
            // formatted.
            return EthernetHsc.GenerateHeader(delimeter);
        }
    }
}
