/*
 * A table list of active alarm items. Its header row uses the same four columns, trailing
 * delimiter and newline as each item's ToRawString, so title and rows line up in tab or comma
 * output.
 */
using System.Text;

using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class CActiveAlarmList : CTableDataList<IActiveAlarmItem>
    {
        public override string GetTitle(string delimeter = "\t")
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("Date & Time").Append(delimeter).Append("Description").Append(delimeter).Append("Interface")
                .Append(delimeter).Append("Severity").Append(delimeter).Append(System.Environment.NewLine);

            return sb.ToString();
        }
    }
}
