/*
 * Formats recent event records as delimited text rows, and the list class supplies a header row in
 * the same column order: number, date and time, description, interface, severity.
 */
using System;
using System.Linq;
using System.Text;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public sealed class CRecentEventItem : IRecentEventItem
    {
        #region IDataItem members
        public string DateAndTime { get; internal set; }
        public string Description { get; internal set; }
        public string Interface { get; internal set; }
        public GlobalConsts.eTrapType Severity { get; internal set; }
        public int Number { get; internal set; }

        #endregion



        #region ITableDataItem Members

        public string ToRawString(string delimeter = "\t")
        {
            //avoiding column add in CSV due to P2P link description gets slip by comma separator
            if (delimeter.Equals(","))
            {
                // Writes the result back to the item, so the description keeps spaces in place of
                // commas on every later call. A null Description throws here.
                Description = Description.Replace(",", " ");
            }
            
            StringBuilder sb = new StringBuilder(); 

            // Every column, the last one included, is followed by the delimiter, and then
            // Environment.NewLine ends the row. Severity prints as its enum name, so number 3 with
            // a tab delimiter gives "3\t…\t<name>\t" and then the newline.
            sb.Append(Number).Append(delimeter)
              .Append(DateAndTime).Append(delimeter)
              .Append(Description).Append(delimeter)
              .Append(Interface).Append(delimeter)
              .Append(Severity).Append(delimeter)
              .Append(Environment.NewLine);
            return sb.ToString();
        }

        #endregion
    }

    public sealed class CRecentEventList : CTableDataList<IRecentEventItem>
    {
        public override string GetTitle(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            // Also ends with a trailing delimiter and a newline, so the header has the same column
            // count as the rows.
            sb.Append("Number").Append(delimeter)
              .Append("Date & Time").Append(delimeter)
              .Append("Description").Append(delimeter)
              .Append("Interface").Append(delimeter)
              .Append("Severity").Append(delimeter)
              .Append(Environment.NewLine);
            return sb.ToString();
        }
    }
}
