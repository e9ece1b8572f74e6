/*
 * A map item that carries a point's name and address alongside the location passed to MapObject.
 */
using Telerik.Windows.Controls.Map;

namespace VelmeVan.Map.ViewModels
{
    internal class PointPropertiesViewModel : MapObject
    {
        public string PointName { get; set; }
        public string PointAddress { get; set; }

        public PointPropertiesViewModel(Location geoLocation, string name, string address)
            : base(geoLocation)
        {
            PointName = name;
            PointAddress = address;
        }
    }
}
