/*
 * A map item holding only a location; it adds nothing to MapObject.
 */
using Telerik.Windows.Controls.Map;

namespace VelmeVan.Map.ViewModels
{

    public class SmallCellViewModel : MapObject
    {
        public SmallCellViewModel(Location location)
            : base(location)
        {
        }
    }
}
