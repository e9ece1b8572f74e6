/*
 * Picks an icon pack URI for an enum value, choosing which enum by the converter parameter.
 * "HsuMobilityType" reads the value as a mobility type and "HsuResourceType" reads it as a
 * resource type. Values without an icon and unknown parameters give null, so no image is shown.
 * Conversion runs one way only.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace BraveRo.Converters
{
    public class EnumToImageConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The parameter must be non-null, since ToString is called on it directly.
            if(parameter.ToString().Equals("HsuMobilityType"))
            {
	            switch ((BLConsts.MobilityTypes)value)
	            {
	                // Regular and RR share the tower icon, and WirelessResidential and Residential
	                // share the house icon.
	                case BLConsts.MobilityTypes.Regular:
		            case BLConsts.MobilityTypes.RR:
	                    return @"pack://application:,,,/BraveRo;component\Resources/Images/tower16.png";
                    case BLConsts.MobilityTypes.Nomadic:
                        return @"pack://application:,,,/BraveRo;component\Resources/Images/nomad16.png";
                    case BLConsts.MobilityTypes.Mobile:
                        return @"pack://application:,,,/BraveRo;component\Resources/Images/car16.png";
                    case BLConsts.MobilityTypes.WirelessResidential:
                    case BLConsts.MobilityTypes.Residential:
                        return @"pack://application:,,,/BraveRo;component\Resources/Images/house16.png";
                    default:
                        return null;
                }
            }
            if (parameter.ToString().Equals("HsuResourceType"))
            {
                switch ((BLConsts.HsuResourceTypes) value)
                {
                    // Only CIR and best-effort resources get an icon.
                    case BLConsts.HsuResourceTypes.ReqCIR:
                        return @"pack://application:,,,/BraveRo;component\Resources/Images/CIR16.png";
                    case BLConsts.HsuResourceTypes.ReqBestEffort:
                        return @"pack://application:,,,/BraveRo;component\Resources/Images/BE16.png";
                    default:
                        return null;
                }
            }
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
