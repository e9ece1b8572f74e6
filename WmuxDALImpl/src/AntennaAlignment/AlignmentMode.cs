namespace WmuxDALImpl.AntennaAlignment
{
    /// <summary>
    /// Commands the element writes to the unit's alignment command (MibAttributes.AlignmentCmd):
    /// enter alignment, measure statistics at the current aim, run without a fixed aim, stop the
    /// measuring and leave alignment. The unit's stand-in keeps the value it is given.
    /// </summary>
    public enum AlignmentMode
    {
        Initial = 1,
        Stat = 2,
        OperationalNoFixed = 3,
        Stop = 4,
        Exit = 5,
    }
}
