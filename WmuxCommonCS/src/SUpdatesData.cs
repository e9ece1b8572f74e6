using WmuxCommonCS;


namespace WmuxCommonCS
{
    #region StructUpdatesData

    /// <summary>
    /// A value type. Clear on a copy, such as one read from a property, resets only that copy.
    /// </summary>
    public struct SUpdatesData
    {
        
        /// <summary>
        /// Variable for keeping the manager version.
        /// </summary>
        public string ManagerVersion;
        /// <summary>
        /// Variable that contains the last update URL.
        /// </summary>
        public string ManagerURL;

        /// <summary>
        /// Variable for keeping if the product has to notify the user.
        /// </summary>
        public bool Notify;

        public void Clear()
        {
            // Resets to empty strings, not null.
            ManagerVersion = string.Empty;
            ManagerURL = string.Empty;
            Notify = false;
        }
    }

    #endregion
}
