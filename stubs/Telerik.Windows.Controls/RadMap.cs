// Stands in for Telerik's RadMap: an ItemsControl of layers with a centre, a zoom level, a provider,
// the Mercator spatial reference and the MapMouseClick event (raised on a left click with the
// location under the mouse).
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using Telerik.Windows.Controls.Map;

[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")]
[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.Map")]
[assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.DragDrop")]
[assembly: XmlnsPrefix("http://schemas.telerik.com/2008/xaml/presentation", "telerik")]

namespace Telerik.Windows.Controls
{
    public class RadMap : ItemsControl
    {
        internal const double TileSize = 256;

        public static readonly DependencyProperty CenterProperty =
            DependencyProperty.Register("Center", typeof(Location), typeof(RadMap), new PropertyMetadata(new Location(0, 0)));

        public static readonly DependencyProperty ZoomLevelProperty =
            DependencyProperty.Register("ZoomLevel", typeof(double), typeof(RadMap), new PropertyMetadata(1.0, null, CoerceZoomLevel));

        public static readonly DependencyProperty MinZoomLevelProperty =
            DependencyProperty.Register("MinZoomLevel", typeof(double), typeof(RadMap), new PropertyMetadata(1.0));

        public static readonly DependencyProperty MaxZoomLevelProperty =
            DependencyProperty.Register("MaxZoomLevel", typeof(double), typeof(RadMap), new PropertyMetadata(20.0));

        /// <summary>
        /// In this stub the provider is only stored: no tiles or images are fetched from it or
        /// drawn, unlike Telerik's RadMap, which shows the map its provider supplies.
        /// </summary>
        public static readonly DependencyProperty ProviderProperty =
            DependencyProperty.Register("Provider", typeof(MapProviderBase), typeof(RadMap), new PropertyMetadata(null));

        private readonly ISpatialReference _spatialReference = new MercatorProjection();

        public event EventHandler<MapMouseRoutedEventArgs> MapMouseClick;

        public Location Center
        {
            get { return (Location)GetValue(CenterProperty); }
            set { SetValue(CenterProperty, value); }
        }

        public double ZoomLevel
        {
            get { return (double)GetValue(ZoomLevelProperty); }
            set { SetValue(ZoomLevelProperty, value); }
        }

        public double MinZoomLevel
        {
            get { return (double)GetValue(MinZoomLevelProperty); }
            set { SetValue(MinZoomLevelProperty, value); }
        }

        public double MaxZoomLevel
        {
            get { return (double)GetValue(MaxZoomLevelProperty); }
            set { SetValue(MaxZoomLevelProperty, value); }
        }

        public MapProviderBase Provider
        {
            get { return (MapProviderBase)GetValue(ProviderProperty); }
            set { SetValue(ProviderProperty, value); }
        }

        public ISpatialReference SpatialReference
        {
            get { return _spatialReference; }
        }

        /// <summary>The part of the world that the map can show.</summary>
        public LocationRect GeoBounds
        {
            get
            {
                return new LocationRect(new Location(MercatorProjection.MaxLatitude, -180),
                                        new Location(-MercatorProjection.MaxLatitude, 180)) { MapControl = this };
            }
        }

        /// <summary>Width in pixels of the whole world at the current zoom level.</summary>
        internal double WorldPixelSize
        {
            get { return TileSize * Math.Pow(2, ZoomLevel); }
        }

        private static object CoerceZoomLevel(DependencyObject d, object value)
        {
            var map = (RadMap)d;
            return Math.Max(map.MinZoomLevel, Math.Min(map.MaxZoomLevel, (double)value));
        }

        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);
            var handler = MapMouseClick;
            if (handler != null)
            {
                var location = Location.GetCoordinates(this, e.GetPosition(this));
                handler(this, new MapMouseRoutedEventArgs(location) { Source = this });
            }
        }
    }

    /// <summary>The point of a map item that sits on its location, as fractions of its size.</summary>
    public class HotSpot
    {
        public double X { get; set; }
        public double Y { get; set; }
    }
}

namespace Telerik.Windows.Controls.Map
{
    public class MapMouseRoutedEventArgs : RoutedEventArgs
    {
        public MapMouseRoutedEventArgs(Location location)
        {
            Location = location;
        }

        public Location Location { get; private set; }
    }
}
