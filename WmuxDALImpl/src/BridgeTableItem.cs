/*
 * Represents one bridge table row and renders it as a delimited text line whose column order
 * matches the title that BridgeTableItemList.GetTitle builds.
 */
using System;
using System.Linq;
using System.Text;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;


namespace WmuxDALImpl
{
    public class BridgeTableItem : IBridgeTableItem
    {
        public int InterfaceId { get; internal set; }
        public string MacAddress { get; internal set; }
        public string CpeName { get; set; }
        public string Location { get; set; }

        public int Number { get; set; }

        /// <summary>
        /// Writes Number, CpeName, Location and MacAddress, each followed by the delimiter, then a
        /// newline. InterfaceId is not written, and a null string appends nothing.
        /// </summary>
        public string ToRawString(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(Number)
                .Append(delimeter)
                .Append(CpeName)
                .Append(delimeter)
                .Append(Location)
                .Append(delimeter)
                .Append(MacAddress)
                .Append(delimeter)
                .Append(Environment.NewLine);
            return sb.ToString();
        }
    }
}
