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
    }

    #endregion
    #endregion
}
