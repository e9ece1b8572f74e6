/*
 * VLAN tagging contracts: the data object exposes four ports, a support flag, a limited-gigabit
 * flag and dirty flags for each setting group. Each port holds its chosen ingress and egress modes
 * and the modes it offers, plus its untagged VIDs both as one string and in eight slots. Filtering
 * ports add filtered VIDs in the same form.
 */
namespace WmuxMVCInterfaces
{
    using System.Collections.Generic;

    public interface IVLANTaggingData
    {
        bool Supported { get; }
        /// <summary>
        /// LAN1, LAN2 and SFP each have VID and filtered-VID dirty flags below, while WAN has
        /// neither.
        /// </summary>
        IInterfacePort LAN1 { get; }
        IInterfacePort LAN2 { get; }
        IInterfacePort SFP { get; }
        IInterfacePort WAN { get; }
        bool IsPortDefVIDDirty { get; }
        bool IsIngressModesDirty { get; }
        bool IsEgressModesDirty { get; }
        bool IsLAN1VIDsDirty { get; }
        bool IsLAN2VIDsDirty { get; }
        bool IsSFPVIDsDirty { get; }
        bool IsLAN1FilteredVIDsDirty { get; }
        bool IsLAN2FilteredVIDsDirty { get; }
        bool IsSFPFilteredVIDsDirty { get; }
        bool IsGbeLimited { get; }
    }

    public interface IInterfacePort
    {
        IEgressMode EgressMode { get; set; }
        IIngressMode IngressMode { get; set; }
        bool Supported { get; set; }
        List<IIngressMode> AvailableIngressModes { get; }
        List<IEgressMode> AvailableEgressModes { get; }

        string UntaggedVIDs { get; set; }
        string UntaggedVID1 { get; set; }
        string UntaggedVID2 { get; set; }
        string UntaggedVID3 { get; set; }
        string UntaggedVID4 { get; set; }
        string UntaggedVID5 { get; set; }
        string UntaggedVID6 { get; set; }
        string UntaggedVID7 { get; set; }
        string UntaggedVID8 { get; set; }

        //combo of VID.Priority
        string VLAN_ID_Priority { get; }

        //used for Port Default VID and Priority
        string VlanID { get; set; }
        string VLANPriority { get; set; }
    }

    /// <summary>
    /// Adds filtered VIDs to a port, in the same single-string plus eight-slot layout as the
    /// untagged VIDs.
    /// </summary>
    public interface IInterfacePortWithFiltering : IInterfacePort
    {
        string FilteredVIDs { get; set; }
        string FilteredVID1 { get; set; }
        string FilteredVID2 { get; set; }
        string FilteredVID3 { get; set; }
        string FilteredVID4 { get; set; }
        string FilteredVID5 { get; set; }
        string FilteredVID6 { get; set; }
        string FilteredVID7 { get; set; }
        string FilteredVID8 { get; set; }
    }

    public interface IEgressMode
    {
        eVLANEgressModes DataValue { get; set; }
        /// <summary>
        /// This is a settable integer form next to the enum value; for example, transparent in
        /// eVLANEgressModes is 1.
        /// </summary>
        int DataValueInt { get; set; }
        string DisplayValue { get; }
    }

    public interface IIngressMode
    {
        eVLANIngressModes DataValue { get; set; }
        int DataValueInt { get; set; }
        string DisplayValue { get; }
    }
}
