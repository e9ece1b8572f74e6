using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    /// <summary>
    /// For option buttons: the parameter "bulk" or "checkpoint" names the option. Convert is true
    /// only when value equals that option. ConvertBack maps true to that option, false (the button
    /// unchecked because another option was chosen) to nothing, and bad values to Undefind.
    /// </summary>
    public class BackupUploadTypeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // return false on missing/invalid parameters
            if (parameter != null && parameter is string && value != null)
            {
                // return false if value isn't in the enum
                if (Enum.IsDefined(typeof(GlobalConsts.BulkUploadTypes), value) == false)
                {
                    return false;
                }
                switch (parameter.ToString())
                {
                    case "bulk":
                        return  (GlobalConsts.BulkUploadTypes)value == GlobalConsts.BulkUploadTypes.Bulk;
                    case "checkpoint":
                        return (GlobalConsts.BulkUploadTypes)value == GlobalConsts.BulkUploadTypes.CheckPoint;
                }
                return false;
            }
            return false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // return undefined on bad values
            if (!(value is bool) || !(parameter is string))
            {
                return GlobalConsts.BulkUploadTypes.Undefind;
            }
            if ((bool)value)
            {
                switch ((string)parameter)
                {
                    case "bulk":
                        return GlobalConsts.BulkUploadTypes.Bulk;
                    case "checkpoint":
                        return GlobalConsts.BulkUploadTypes.CheckPoint;
                    default:
                        return GlobalConsts.BulkUploadTypes.Undefind;
                }
            }
            return Binding.DoNothing;
        }
    }
}
