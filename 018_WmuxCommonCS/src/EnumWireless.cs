namespace WmuxCommonCS
{
    #region Enums
    #region Discovery
    public enum DiscoveryOptions
    {
        All = 1,
        MastersOnly,
        MyDomainOnly,
        MastersInMyDomain,
        // The discovery that 019's diagnostics report asks of the other site of the link.
        RetrieveOtherSite,
        // Names of 025's HSS windows: discovery of all devices, and of the units without a master.
        AllDevices = All,
        AnyRootless = RetrieveOtherSite + 1,
    }
    #endregion
    #region BSA
    /// <summary>
    /// none is -1 and Inactive is 1, so 0 matches no member.
    /// </summary>
    public enum BsaOperationModes
    {
        none = -1,
        Inactive = 1,
        Bwa,
        Scb,
        // Mode of 006's channel-bandwidth list converter.
        DynamicCbw,
    }

    #endregion
    #endregion
}
