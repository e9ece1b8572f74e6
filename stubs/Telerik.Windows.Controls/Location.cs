// Stands in for Telerik's map geography: Location (latitude/longitude with the pixel and logical
// conversions on a RadMap), LocationRect (a geographic rectangle with the zoom level and centre that
// fit it into a map), ISpatialReference and the Mercator projection that RadMap uses.
using System;
using System.Windows;

namespace Telerik.Windows.Controls.Map
{
    public struct Location
    {
        public Location(double latitude, double longitude) : this()
        {
            Latitude = latitude;
            Longitude = longitude;
        }

        public double Latitude { get; set; }
        public double Longitude { get; set; }

        /// <summary>The point in the map's logical space (0..1 both ways) under a pixel of the map control.</summary>
        public static Point PixelToLogical(RadMap map, Point pixel)
        {
            var center = map.SpatialReference.GeographicToLogical(map.Center);
            var size = map.WorldPixelSize;
            return new Point(center.X + (pixel.X - map.ActualWidth / 2) / size,
                             center.Y + (pixel.Y - map.ActualHeight / 2) / size);
        }

        /// <summary>The location under a pixel of the map control.</summary>
        public static Location GetCoordinates(RadMap map, Point pixel)
        {
            return map.SpatialReference.LogicalToGeographic(PixelToLogical(map, pixel));
        }

        /// <summary>The pixel of the map control at which this location is shown.</summary>
        public Point GetPoint(RadMap map)
        {
            var center = map.SpatialReference.GeographicToLogical(map.Center);
            var logical = map.SpatialReference.GeographicToLogical(this);
            var size = map.WorldPixelSize;
            return new Point((logical.X - center.X) * size + map.ActualWidth / 2,
                             (logical.Y - center.Y) * size + map.ActualHeight / 2);
        }

        public override bool Equals(object obj)
        {
            return obj is Location && this == (Location)obj;
        }

        public override int GetHashCode()
        {
            return Latitude.GetHashCode() ^ (Longitude.GetHashCode() << 1);
        }

        public static bool operator ==(Location a, Location b)
        {
            return a.Latitude.Equals(b.Latitude) && a.Longitude.Equals(b.Longitude);
        }

        public static bool operator !=(Location a, Location b)
        {
            return !(a == b);
        }

        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", Latitude, Longitude);
        }
    }

    public struct LocationRect
    {
        private double _north, _west, _south, _east;

        /// <summary>Any two opposite corners.</summary>
        public LocationRect(Location first, Location second) : this()
        {
            _north = Math.Max(first.Latitude, second.Latitude);
            _south = Math.Min(first.Latitude, second.Latitude);
            _west = Math.Min(first.Longitude, second.Longitude);
            _east = Math.Max(first.Longitude, second.Longitude);
        }

        public double North { get { return _north; } set { _north = value; } }
        public double South { get { return _south; } set { _south = value; } }
        public double West { get { return _west; } set { _west = value; } }
        public double East { get { return _east; } set { _east = value; } }

        public Location Northwest { get { return new Location(_north, _west); } }
        public Location Southeast { get { return new Location(_south, _east); } }

        /// <summary>The map whose size ZoomLevel is measured against.</summary>
        public RadMap MapControl { get; set; }

        public Location Center
        {
            get { return new Location((_north + _south) / 2, (_west + _east) / 2); }
        }

        public bool Contains(Location location)
        {
            return location.Latitude <= _north && location.Latitude >= _south
                && location.Longitude >= _west && location.Longitude <= _east;
        }

        /// <summary>True when the straight line from one location to the other touches the rectangle.</summary>
        public bool IntersectWithLine(Location start, Location end)
        {
            // Liang-Barsky clipping of the segment against the rectangle, in degrees.
            double t0 = 0, t1 = 1;
            var dx = end.Longitude - start.Longitude;
            var dy = end.Latitude - start.Latitude;
            var p = new[] { -dx, dx, -dy, dy };
            var q = new[] { start.Longitude - _west, _east - start.Longitude, start.Latitude - _south, _north - start.Latitude };
            for (var i = 0; i < 4; i++)
            {
                if (p[i] == 0)
                {
                    if (q[i] < 0)
                        return false;
                    continue;
                }
                var t = q[i] / p[i];
                if (p[i] < 0)
                    t0 = Math.Max(t0, t);
                else
                    t1 = Math.Min(t1, t);
                if (t0 > t1)
                    return false;
            }
            return true;
        }

        /// <summary>The largest whole zoom level at which the rectangle fits into MapControl.</summary>
        public int ZoomLevel
        {
            get
            {
                var map = MapControl;
                if (map == null)
                    return 1;
                var projection = map.SpatialReference;
                var nw = projection.GeographicToLogical(Northwest);
                var se = projection.GeographicToLogical(Southeast);
                var width = Math.Abs(se.X - nw.X);
                var height = Math.Abs(se.Y - nw.Y);
                var zoomX = width > 0 ? Math.Log(map.ActualWidth / (width * RadMap.TileSize), 2) : map.MaxZoomLevel;
                var zoomY = height > 0 ? Math.Log(map.ActualHeight / (height * RadMap.TileSize), 2) : map.MaxZoomLevel;
                var zoom = Math.Floor(Math.Min(zoomX, zoomY));
                return (int)Math.Max(map.MinZoomLevel, Math.Min(map.MaxZoomLevel, zoom));
            }
        }
    }

    public interface ISpatialReference
    {
        Location LogicalToGeographic(Point logicalPoint);
        Point GeographicToLogical(Location geographicPoint);
    }

    /// <summary>Spherical Mercator: longitude -180..180 to X 0..1, latitude ±85.05 to Y 1..0.</summary>
    public class MercatorProjection : ISpatialReference
    {
        public const double MaxLatitude = 85.05112878;

        public Location LogicalToGeographic(Point logicalPoint)
        {
            var longitude = logicalPoint.X * 360 - 180;
            var latitude = 90 - 360 * Math.Atan(Math.Exp((logicalPoint.Y - 0.5) * 2 * Math.PI)) / Math.PI;
            return new Location(latitude, longitude);
        }

        public Point GeographicToLogical(Location geographicPoint)
        {
            var latitude = Math.Max(-MaxLatitude, Math.Min(MaxLatitude, geographicPoint.Latitude));
            var sin = Math.Sin(latitude * Math.PI / 180);
            var x = (geographicPoint.Longitude + 180) / 360;
            var y = 0.5 - Math.Log((1 + sin) / (1 - sin)) / (4 * Math.PI);
            return new Point(x, y);
        }
    }
}
