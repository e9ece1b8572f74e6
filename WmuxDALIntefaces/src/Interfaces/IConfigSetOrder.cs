/*
 * Priority levels for configuration set orders, and the contract through which each order exposes
 * its level.
 */
namespace WmuxDALIntefaces.Interfaces
{
    public enum SetPrioritys
    {
        /// <summary>
        /// Several later names reuse these explicit values. A switch therefore cannot list an alias
        /// and its original as separate cases, and ToString on a shared value may return either
        /// name.
        /// </summary>
        Undefined = 0,
        Basic = 1,
        TrapUsersAndPassword = 2,
        SnmpV3Users = 3,
        Registration = 4,
        Service = 5,
        Disconnection = 6,
        // The names 009's bulk configuration (the builders and the process controller) gives them.
        DefaultUserSet = Basic,
        First = Basic,
        IpAddress = Disconnection,
        /// <summary>
        /// This is the only member of the alias block with a value of its own: 7, one past
        /// Disconnection's 6.
        /// </summary>
        RegistrationCancel = 7,
        SnmpUser = SnmpV3Users,
        SnmpUsers = SnmpV3Users,
        TrapUserAndPassword = TrapUsersAndPassword,
        UiOnly = TrapUsersAndPassword,
    }

    public interface IConfigSetOrder
    {
        SetPrioritys SetPriority { get; }
    }
}
