namespace WmuxMVCInterfaces
{
    /// <summary>
    /// Get and Set are asynchronous; results come back through the adapter passed to SetController,
    /// so set it first.
    /// </summary>
    public interface IVLANTaggingModel
    {
        void SetController(IVLANTaggingModelAdapter p_controller);
        void GetDataRequested();
        void SetDataRequested();
        /// <summary>
        /// The IsDirty flags tell whether the user's edits differ from the loaded data; when
        /// nothing is dirty a set reports eNotChanged.
        /// </summary>
        bool IsManagementVLANConfigured { get; }
        bool IsDirtyIngressMode { get; }
        bool IsDirtyEgressMode { get; }
        /// <summary>
        /// Per-port support flags; views should hide ports that return false.
        /// </summary>
        bool LAN1Supported { get; }
        bool LAN2Supported { get; }
        bool SFPSupported { get; }
        bool IsDirtyData { get; }
        void Dispose();
    }

    /// <summary>
    /// The numeric values are sent to the unit as they stand, so do not renumber them; -1 is never
    /// sent.
    /// </summary>
    public enum eVLANIngressModes
    {
        notApplicable = -1, //Not valid for the port
        transparent = 1, //no tag (standard or priority tag) is accepted in received frames
        tagFields = 2, //received frames must be tagged (standard or priority tag)
        // Names that 019's VLAN tagging data (indoor unit ports) give these modes.
        Unknown = notApplicable,
        imTransparent = transparent,
        Disable = transparent,
        imTagAll = tagFields,
        UntaggedVLANPositive = tagFields,
        // Name that 025's HSS configuration gives untagged ingress.
        UNTAG = transparent
    }

    /// <summary>
    /// Kept numerically matched to the device's egress mode codes; changing a value breaks reading
    /// and writing the mode.
    /// </summary>
    public enum eVLANEgressModes
    {
        notApplicable = -1,     //not applicable for the port (unsupported mode)
        transparent = 1,        //egress frames are transmitted as received
        unTagAll = 2,           //tags are always removed before frame's transmission
        unTagSelected = 3,      //for each VID a list of egress ports and/or a list of untag ports can be configured
        provider = 4,           //adds to tags an additional tag, as a service delimiter
        providerNoFilter = 5,   //participate in provider services (as opposed to customer services) without VLAN filtering of received frames
        Filtered = 6,           //Filtered interfaces
        // Names that 019's VLAN tagging data (indoor unit ports) give these modes.
        Unknown = notApplicable,
        Transparent = transparent,
        emTransparent = transparent,
        emUntagAll = unTagAll,
        UntaggedRemLANTrans = unTagAll,
        Untagged = unTagSelected,
        emUntagSelected = unTagSelected,
        Tagged = provider,
        emTaggingSelected = provider,
        TaggedRemLANTrans = providerNoFilter,
        emTaggingWithoutFiltering = providerNoFilter,
        Filtering = Filtered,
        emUntagFiltered = Filtered,
        // Names that 025's HSS configuration gives these modes.
        TRANSPARENT = transparent,
        UNTAG = unTagAll
    }

    /// <summary>
    /// With supportedLimited, only VID1 and VID2 on each interface are used.
    /// </summary>
    public enum eVLANTaggingSupport
    {
        notSupported = 1,       //hardware not support VLAN tagging
        supported = 2,          //GSS VLAN Tagging configuration is supported
        supportedLimited = 3,   //VLAN tagging is supported, but the interface VID config supports only the first 2 VIDs
        // Names that 019's VLAN tagging data give these states.
        NONE = notSupported,
        LIMITED = supportedLimited
    }
}
