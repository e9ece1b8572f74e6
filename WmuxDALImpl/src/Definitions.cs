namespace WmuxDALImpl
{
    /// <summary>
    /// Fixed values of the device models: the session of the locally managed unit (remote units
    /// get their link session, "-1" marks one not yet known), the row index of scalar MIB values
    /// (results are keyed attribute name + index, as "0" elsewhere) and the minutes of a day.
    /// </summary>
    internal static class Definitions
    {
        public const string ManagerSessionId = "0";
        public const string DefIndex = "0";
        public const int MinutesInDay = 24 * 60;
    }
}
