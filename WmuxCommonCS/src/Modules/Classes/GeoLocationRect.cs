/*
 * Builds a latitude/longitude box from two opposite corners, keeping both inputs and deriving
 * normalized Northwest and Southeast corners plus an integer Id.
 */
using System.Device.Location;

namespace WmuxCommonCS.Modules.Classes
{
    public class GeoLocationRect
    {
        public GeoCoordinate Location1 { get; set; }
        public GeoCoordinate Location2 { get; set; }
        public GeoCoordinate Northwest { get; set; }
        public GeoCoordinate Southeast { get; set; }
        public int Id { get; set; }

        public GeoLocationRect(GeoCoordinate loc1, GeoCoordinate loc2)
        {
            this.Location1 = loc1;
            this.Location2 = loc2;
            // Id is the sum of all four coordinates truncated toward zero: (10.5, 20.2) and (30.1,
            // 40.9) sum to 101.7, giving 101.
            this.Id = (int)(Location1.Latitude + Location1.Longitude + Location2.Latitude + Location2.Longitude);

            // North ends as the smaller latitude and South as the larger, so (10,20) and (30,5)
            // give Northwest (30,5), Southeast (10,20).
            double North = loc1.Latitude;
            double South= loc1.Latitude;
            double West = loc1.Longitude;
            double East = loc1.Longitude;

            if (loc2.Latitude < North)
                North = loc2.Latitude;
            if (loc2.Latitude > South)
                South = loc2.Latitude;
            if (loc2.Longitude < West)
                West = loc2.Longitude;
            if (loc2.Longitude>East)
                East = loc2.Longitude;

            Northwest = new GeoCoordinate(South, West);
            Southeast = new GeoCoordinate(North, East);
                
        }
    }
}
