/*
 * Formats an allocated-resource number for a grid cell from three bound values: the number, a
 * fixed-resource flag and the resource type. A fixed best-effort resource shows a localized label,
 * another fixed resource shows the number divided by ten, and a non-fixed resource shows the
 * number unchanged. A cast failure is logged and gives an empty string.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    public class AllocatedResourcesGridValueMultiConverter :IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            if(values == null)
            {
                return null;
            }
            try
            {
                var numericalValue = (int)values[0];
                var isFixedResource = (bool)values[1];
                var resourceType = (BLConsts.HsuResourceTypes)values[2];

                if (isFixedResource)
                {
                    if (resourceType == BLConsts.HsuResourceTypes.ReqBestEffort)
                    {
                        return GlobalResource.Gen4BestEffort;
                    }
                    // Fixed amounts are held in tenths, so 25 shows as "2.5", formatted with the
                    // current culture.
                    return(numericalValue/10.0).ToString();
                }
                return numericalValue.ToString();
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
            return string.Empty;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }                                                
    }
}
