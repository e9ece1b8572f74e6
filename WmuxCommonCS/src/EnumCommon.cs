namespace WmuxCommonCS
{

    /// <summary>
    /// Drawing Mode when the progress bar draw
    /// </summary>
    public enum DrawMode
    {
        /// <summary>
        /// Draw from the bottom to the top
        /// </summary>
        BottomUp = 1,
        /// <summary>
        /// Draw form the top to the bottom
        /// </summary>
        TopBottom = 2,
    }

    /// <summary>
    /// Up is 1 and Down is 2, so 0 is no direction.
    /// </summary>
    public enum DSDirection
    {
        Up = 1,
        Down = 2,
        // Members 016 names (their own values, after the device values).
        DOWNLOAD = 1000,
        DS = 1001,
        Downlink = 1002,
        InDirection = 1003,
        OneWay = 1004,
        OutDirection = 1005,
        UPLOAD = 1006,
        US = 1007,
        Uplink = 1008,
    }
}
