/*
 * Keys stored geographic information by name and serial.
 */
namespace WmuxCommonCS
{
    public struct GeoInformationStorageKey
    {
        public string Name { get; set; }
        public string Serial { get; set; }

        public bool IsKeyTheSame(GeoInformationStorageKey geoInfoObj)
        {
            // With no serial of its own, a key compares only names; otherwise either a matching
            // serial or a matching name suffices.
            if (Serial == null && Name != null)
            {
                return geoInfoObj.Name == Name;
            }

            return (geoInfoObj.Serial == Serial)
                   || (geoInfoObj.Name == Name);
        }
    }
}
