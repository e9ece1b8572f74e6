/*
 * A base view model for an item placed on a Telerik map. It holds a location fixed at construction
 * and a settable hot spot that raises a property change when it is set.
 */
using LogoFX.ViewModels;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;

namespace VelmeVan.Map.ViewModels
{
    public class MapObject : ObjectViewModel
    {
        private HotSpot _hotspot;
        public HotSpot ItemHotSpot
        {
            get { return _hotspot; }
            set
            {
                _hotspot = value;
                OnPropertyChanged(() => ItemHotSpot);
            }
        }

        public Location GeoLocation { get; private set; }

        public MapObject(Location geoLocation)
        {
            GeoLocation = geoLocation;
        }
    }
}
