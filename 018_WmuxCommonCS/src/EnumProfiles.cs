namespace WmuxCommonCS
{
    /// <summary>
    /// Disabled is 1 and ReadWrite is 3.
    /// </summary>
    public enum SnmpUserProfile
    {
        Disabled = 1,
        ReadOnly,
        ReadWrite,
        NoAccess,
    }

    /// <summary>
    /// Operator is 5. In both profiles 0 is undefined.
    /// </summary>
    public enum SnmpUserProfileNew
    {
        Disabled = 1,
        Observer,
        Admin,
        Installer,
        Operator
    }
}
