/*
 * Builds the header line for a list of bridge table rows. Each title is followed by the delimiter,
 * matching the delimiter that BridgeTableItem.ToRawString writes after every column.
 */
using System;
using System.Linq;
using System.Text;
using WmuxDALCommon;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    public sealed class BridgeTableItemList : CTableDataList<IBridgeTableItem>
    {
        public override string GetTitle(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("Number").Append(delimeter);
            sb.Append("HSU Name / Interface").Append(delimeter);
            sb.Append("HSU Location").Append(delimeter);
            sb.Append("MAC Address").Append(delimeter);
            sb.Append(Environment.NewLine);

            return sb.ToString();
        }
    }
}
