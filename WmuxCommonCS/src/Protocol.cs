namespace WmuxCommonCS
{
    /// <summary>
    /// Transport protocol
    /// </summary>
    public enum Protocol
    {
        /// <summary>
        /// None comes after the real protocols, so default(Protocol) is TCP.
        /// </summary>
        TCP = 0,
        UDP = 1,
        None = 2
    }
}
