/*
 * Describes an SNMP user entry, and ISnmpUser2 adds the profile attribute value in both int and
 * string form.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ISnmpUser
    {
        int Index { get; set; }
        string UserName { get; set; }
        string Password { get; set; }
        SnmpUserProfile Profile { get; set; }
        string LastAccessTime { get; set; }
    }
    public interface ISnmpUser2 : ISnmpUser
    {
        int ProfileAttrValue { get; set; }
        string ProfileAttrStringValue { get; set; }

    }
}
