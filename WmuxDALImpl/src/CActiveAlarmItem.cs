/*
 * One row of the active alarm table. ToRawString renders the row's four fields as a delimited text
 * line in the same column order that CActiveAlarmList.GetTitle writes: Date & Time, Description,
 * Interface, Severity.
 */
using System;
using System.Text;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    class CActiveAlarmItem : IActiveAlarmItem
    {
        #region Properties

        public string DateAndTime
        {
            get { return _dateAndTime; }
             internal set{ _dateAndTime = value; }
        }

        public string Description
        {
            get { return _description; }
            internal set { _description = value; }
        }

        public string Interface
        {
            get { return _interface; }
            set { _interface = value; }
        }

        public GlobalConsts.eTrapType Severity
        {
            get{ return _severity; }
            internal set { _severity = value; }
        }
        #endregion

        #region Methods

        public string ToRawString(string delimeter = "\t")
        {
            // When the delimiter is a comma, commas in the description become spaces so the row
            // still splits into four columns. The replacement is written back to Description, so
            // the stored text stays changed afterwards.
            if (delimeter.Equals(","))
            {
                Description = Description.Replace(",", " ");
            }
            
            StringBuilder sb = new StringBuilder();
            // Every field, including the last, is followed by the delimiter, so each row ends with
            // a trailing delimiter before the newline. Severity is appended as the enum's name.
            sb.Append(DateAndTime).Append(delimeter).Append(Description).Append(delimeter).Append(Interface).Append(delimeter)
                .Append(Severity).Append(delimeter).Append(Environment.NewLine);
            
            return sb.ToString();
        }
        #endregion

        #region Members

        string _dateAndTime;
        string _description;
        string _interface;
        GlobalConsts.eTrapType _severity;

        #endregion
    }
}
