// Stands in for Telerik's LocationDegrees: a Location given as degrees, minutes and seconds
// (016's coordinates pages show latitude and longitude so).
namespace Telerik.Windows.Controls.Map
{
    public class LocationDegrees
    {
        public LocationDegrees(Location location)
        {
            Latitude = new Angle(location.Latitude);
            Longitude = new Angle(location.Longitude);
        }

        public Angle Latitude { get; private set; }
        public Angle Longitude { get; private set; }

        /// <summary>One angle: whole degrees (with the sign), whole minutes and seconds of its absolute value.</summary>
        public class Angle
        {
            public Angle(double value)
            {
                var abs = System.Math.Abs(value);
                var degrees = (int)abs;
                Minutes = (int)((abs - degrees) * 60);
                Seconds = (abs - degrees - Minutes / 60.0) * 3600;
                Degrees = value < 0 ? -degrees : degrees;
            }

            public int Degrees { get; private set; }
            public int Minutes { get; private set; }
            public double Seconds { get; private set; }
        }
    }
}
