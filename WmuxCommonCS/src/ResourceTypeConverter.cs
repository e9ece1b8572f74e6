/*
 * Maps resource-type enum values (AA, BE, undefined) to localized resource labels for WPF
 * bindings, and parses those labels back. Convert returns an empty string for any other enum
 * value. ConvertBack treats every string it does not recognise as undefined.
 */
using System;
using System.Windows.Data;
using System.Globalization;

namespace WmuxCommonCS
{
    [ValueConversion(typeof(BLConsts.HsuResourceTypes), typeof(String))]
    public class ResourceTypeConverter : IValueConverter
    {
        public Object Convert(Object value, Type targetType = null, Object parameter = null, CultureInfo culture = null)
        {
            // Unboxing throws if value is null or not this enum type.
            switch( (BLConsts.HsuResourceTypes) value)
            {
                case BLConsts.HsuResourceTypes.AA:
                    return GlobalResource.Gen4AssuredAllocation;
                case BLConsts.HsuResourceTypes.BE:
                    return GlobalResource.Gen4BestEffort;
                case BLConsts.HsuResourceTypes.undefined:
                    return GlobalResource.Gen4UndefinedServiceType;
                default:
                    return String.Empty;
            }
        }

        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // A direct cast: a non-string value throws here, and a null value throws at the Equals
            // call below.
            string val = (string)value;
            if (val.Equals(GlobalResource.Gen4AssuredAllocation))
            {
                return BLConsts.HsuResourceTypes.AA;
            }
            else if(val.Equals(GlobalResource.Gen4BestEffort))
            {
                return BLConsts.HsuResourceTypes.BE;  
            }
            else
            {
                // Also reached by the undefined-service label itself and by an empty string.
                return BLConsts.HsuResourceTypes.undefined;
            }
        }
    }
}
