/*
 * Resolves a sector's service category name from an index for WPF multi-binding, but only when the
 * converter parameter is the string "name". Any other parameter, or an index past the list, gives
 * null.
 */
using System;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public class ServiceCategoryConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (!(parameter is string))
                return null;

            if (parameter.Equals("name"))
            {                
                var serviceCategoryIndex = (int)values[0];
                var sector = (IBtsSector)values[1];
                // Index 0 means undefined, and index n maps to list position n-1, so 3 reads the
                // third category.
                if (serviceCategoryIndex == 0)
                    return GlobalResource.antUndefined;
                if (sector.HsuCategories.ServiceCategories.Count > (serviceCategoryIndex - 1))
                    return sector.HsuCategories.ServiceCategories[serviceCategoryIndex - 1].CategoryName;
            }
            return null;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
