namespace WmuxDALCommon
{
    /// <summary>
    /// Holds a communication response object and it's associated description.
    /// For example if communication to a service failed, then this object will get a flag of false with description telling the reason why communciation failed.
    /// In case the service required communication succeeded, the flag will be true, however description will be null
    /// </summary>
    public class CommunicationResponse
    {
        /// <summary>
        /// Set only through the constructor, so a response cannot change after creation.
        /// </summary>
        public bool Success { get; private set; }
        public string Description { get; private set; }

        public CommunicationResponse(bool status, string desc)
        {
            Success = status;
            Description = desc;
        }
    }
}
