namespace WmuxCommonCS
{
    #region SEthPortStates

    /// <summary>
    /// Ethernet Port States
    /// </summary>
    public struct SEthPortStates
    {
        /// <summary>
        /// All three states are raw ints. A new struct starts with each at 0.
        /// </summary>
        public int OperState;
        public int AdminState;
        public int FailureAction;
    } 
    #endregion
}
