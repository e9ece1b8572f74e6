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
        // Members 016 names (their own values, after the device values).
        AllRadios = 1000,
        HssMasters = 1001,
        HssMastersDomainOnly = 1002,
        Serial = 1003,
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
        // Members 016 names (their own values, after the device values).
        BSA_ONLINE = 1000,
        Bsa = 1001,
        DISABLE = 1002,
        Disabled = 1003,
        Hbs = 1004,
        IP = 1005,
        On = 1006,
    }

    #endregion
    #endregion
}
