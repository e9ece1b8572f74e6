/*
 * Describes a device's VLAN settings as a list of ports. Each port carries a mode, the fields used
 * in provider or tag mode, four egress filters with untag flags, a TPID choice, and a dictionary
 * from VlanMibsFields to lists of MIB names. The enums number the modes and fields. Several of
 * them also hold a second set of names, some aliased to the first set and some with their own
 * values from 1000.
 */
using System.Collections.Generic;
using LogoFX.Data;
using System.Windows.Controls;

namespace WmuxDALIntefaces
{
    public interface IVlanConfig : IModel, IHaveId<int>, IClonable<IVlanConfig>
    {
        List<IVlanPort> VlanPorts { get; }
        void Clear();
    }

    public interface IVlanPort : IModel, IHaveId<int>, IClonable<IVlanPort>
    {
        eVlanMode VlanMode { get; set; }

        // Port defined when given VlanMode == eVlanMode.Provider
        int ProviderVlanId { get; set; }
        int ProviderVlanPriority { get; set; }

        // Port defined when given VlanMode == eVlanMode.Tag
        eVlanIngressMode IngressMode { get; set; }
        eVlanEgressMode EgressMode { get; set; }

        int TagVlanId { get; set; }
        int TagVlanPriority { get; set; }

        int TagVlanFilter1 { get; set; }
        int TagVlanFilter2 { get; set; }
        int TagVlanFilter3 { get; set; }
        int TagVlanFilter4 { get; set; }

        bool UntagFilteredSupported { get; }
        bool UntagFiltered1 { get; set; }
        bool UntagFiltered2 { get; set; }
        bool UntagFiltered3 { get; set; }
        bool UntagFiltered4 { get; set; }
        int UntagFilteredBitmap { get; }

        bool VlanTpidSupported { get; }
        string VlanProviderTpid { get; set; }
        List<string> VlanProviderTpidList { get; }

        /// <summary>
        /// A lookup finds an entry only under the same VlanMibsFields member that was used to store
        /// it. This matters because similar fields in the enum carry different values.
        /// </summary>
        Dictionary<VlanMibsFields, List<string>> VlanMibDictionary { get; }
    }

    public enum VlanMibsFields
    {
        MajorMode = 0,
        EgressMode  = 1,
        IngressMode = 2,
        TableTag = 3,
        TabelPriority = 4,
        EgressFilter1 = 5,
        EgressFilter2 = 6,
        EgressFilter3 = 7,
        EgressFilter4 = 8,
        UntagFilteredBitmap = 9,
        ProviderTPID = 10,
        /// <summary>
        /// EGRESS_MODE follows ProviderTPID (10), so the uppercase names run from 11 to 21. None of
        /// them equals a mixed-case member above: for example EGRESS_MODE is 11 while EgressMode is
        /// 1.
        /// </summary>
        EGRESS_MODE,
        FILTER1,
        FILTER2,
        FILTER3,
        FILTER4,
        INGRESS_MODE,
        MAJOR_MODE,
        PRIORITY,
        TAG,
        TPID,
        UNTAG_FILTERED,
        // The names 009 BtsCommon.CreateVlanConfiguration reads a port's MIB names by (CVlanPort's dictionary keys).
        VlanEgressMode = EGRESS_MODE,
        VlanFilter1 = FILTER1,
        VlanFilter2 = FILTER2,
        VlanFilter3 = FILTER3,
        VlanFilter4 = FILTER4,
        VlanIngressMode = INGRESS_MODE,
        VlanMode = MAJOR_MODE,
        VlanProviderVlanId = TAG,
        VlanProviderVlanPriority = PRIORITY,
        VlanTpidProviderLsbConnection = TPID,
        VlanUntagFilteredFramesEnable = UNTAG_FILTERED,
        // Members 016 names (their own values, after the device values).
        TagVlanEgrFilter1 = 1000,
        TagVlanEgrFilter2 = 1001,
        TagVlanEgrFilter3 = 1002,
        TagVlanEgrFilter4 = 1003,
        TagVlanId = 1004,
        TagVlanPriority = 1005,
        VlanProvideTpid = 1006,
    }

    /// <summary>
    /// Each filter is one bit, so a bitmap can hold any mix of them: untag filters 1 and 3 give 1 |
    /// 4 = 5, and 0 means none.
    /// </summary>
    public enum UntagFilterBitMaps
    {
        EmptyFilterBitmap = 0,
        FilterBitmap1 = 1,
        FilterBitmap2 = 2,
        FilterBitmap3 = 4,
        FilterBitmap4 = 8
    }

    public enum eVlanMode
    {
        /// <summary>
        /// Undef is 0, so an unset mode reads as Undef. CustomDefined through eUnspecified take 4
        /// to 9 after Provider.
        /// </summary>
        Undef = 0,
        Disabled = 1,
        Tag = 2,
        Provider = 3,
        CustomDefined,
        Q_in_Q,
        SingleTag,
        Tagged,
        Transparent,
        eUnspecified,
        // Members 016 names (their own values, after the device values).
        CVLAN_QINQ = 1000,
        PROVIDER_SUB_INF = 1001,
        Unknown = 1002,
    }

    public enum eVlanIngressMode
    {
        /// <summary>
        /// Network and Tagged continue after Tag as 3 and 4.
        /// </summary>
        Undef = 0,
        Transparent = 1,
        Tag = 2,
        Network,
        Tagged,
        // Members 016 names (their own values, after the device values).
        Frame = 1000,
    }

    public enum eVlanEgressMode
    {
        /// <summary>
        /// AllFilteredOut through UntagFiltered continue from UntagFilter, taking 5 to 8.
        /// </summary>
        Undef = 0,
        Transparent = 1,
        UntagAll = 2,
        Filter = 3,
        UntagFilter = 4,
        AllFilteredOut,
        Filtered,
        SomeNotFilteredOut,
        UntagFiltered,
        // Members 016 names (their own values, after the device values).
        CVLAN_SVLAN = 1000,
        CVLAN_SVLAN_FILTERED = 1001,
        PlainNoTag = 1002,
        TAG_FILTERED = 1003,
    }
}
