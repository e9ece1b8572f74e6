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
        // Names of the SNMP user lists (008 SnmpUser, SnmpUserNew); Null: no profile read yet.
        Null = 0,
        Read_Only = ReadOnly,
        Read_Write = ReadWrite,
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
