/*
 * Read-only SNMP community strings for read, read-write and trap access.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISecurityParams : IModel
    {
        string ReadCommunity { get; }
        string ReadWriteCommunity { get; }
        string TrapCommunity { get; }
    }
}
