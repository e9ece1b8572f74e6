using System.Collections;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    /// <summary>
    /// The bitmap conversions of the VLAN port membership (CBtsManager), called as extension
    /// methods; bit i of the value is entry i of the array.
    /// </summary>
    internal static class BitArrayExtensions
    {
        public static int convertBitArrayToInt(this BitArray bits)
        {
            return GlobalMethods.convertBitArrayToInt(bits);
        }

        public static long convertBitArrayToLong(this BitArray bits)
        {
            long value = 0;
            for (int i = 0; bits != null && i < bits.Length && i < 64; i++)
                if (bits[i]) value |= 1L << i;
            return value;
        }

        public static BitArray convertIntToBitArray(this int value)
        {
            return GlobalMethods.convertIntToBitArray(value);
        }
    }
}
