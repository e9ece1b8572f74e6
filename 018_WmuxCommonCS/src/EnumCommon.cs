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
    }
}
