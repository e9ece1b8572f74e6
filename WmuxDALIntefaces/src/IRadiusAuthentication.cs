/*
 * Describes RADIUS authentication settings as the base RADIUS model plus read-only capability
 * flags and two address tables: the access-control list and the white list. Both row types share
 * one row contract. Each row holds an index, an IP address and a subnet mask, the Mib names tied
 * to those two values, a flag for whether the user may delete all rows, an emptiness flag, and
 * operations to overwrite or clear the row.
 */
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IRadiusAuthentication : IRadiusBase, IClonable<IRadiusAuthentication>
    {
        bool IsFeatureAllowed { get; }
        bool IsRadiusAuthenticationAllowed { get; }
        bool IsAclAllowed { get; }
        bool IsTelnetProtocolEnabled { get; }
       
        List<IAclTableItem> AclItems { get; }
        List<IWhiteListTableItem> WhiteListItems { get; } 
    }

    public interface IRadiusAuthenticationTableItem : IModel
    {
        int Index { get; }
        string IpAddress { get; }
        string SubnetMask { get; } 
        string MibForIpAddress { get; } 
        string MibForSubnet { get; }
        bool CanUserDeleteAll { get; }
        bool IsEmpty { get; }
        void UpdateData(string ip, string subnet);
        void Clear();
    }

    /// <summary>
    /// A row of the access-control list.
    /// </summary>
    public interface IAclTableItem : IRadiusAuthenticationTableItem, IClonable<IAclTableItem>
    {
    }

    /// <summary>
    /// A row of the white list (addresses that bypass user authentication).
    /// </summary>
    public interface IWhiteListTableItem : IRadiusAuthenticationTableItem, IClonable<IWhiteListTableItem>
    {
    }
}
