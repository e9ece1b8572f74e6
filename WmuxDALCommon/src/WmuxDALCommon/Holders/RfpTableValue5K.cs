/*
 * Holds which channel bandwidths a product family supports, one flag per width from 5 to 80.
 * Values are set only through the constructor or the internal setters. The constructor takes the
 * flags in ascending width order (5, 7, 10, 14, 20, 40, 80), not in the order the properties are
 * declared.
 */
using WmuxDALIntefaces;

namespace WmuxDALCommon.Holders
{
    public class RfpTableValue5K
    {
        public string ProductFamily { get; internal set; }
        public bool Support5Bw { get; internal set; }
        public bool Support10Bw { get; internal set; }
        public bool Support20Bw { get; internal set; }
        public bool Support40Bw { get; internal set; }
        public bool Support80Bw { get; internal set; }
        public bool Support14Bw { get; internal set; }
        public bool Support7Bw { get; internal set; }

        public RfpTableValue5K(string product, bool bw5, bool bw7, bool bw10, bool bw14, bool bw20, bool bw40, bool bw80)
        {
            ProductFamily = product;
            Support5Bw = bw5;
            Support7Bw = bw7;
            Support10Bw = bw10;
            Support14Bw = bw14;
            Support20Bw = bw20;
            Support40Bw = bw40;
            Support80Bw = bw80;
        }
    }
}
