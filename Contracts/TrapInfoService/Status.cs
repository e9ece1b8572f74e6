// Contract code for TrapInfo.thrift (enum Status), in the shape of the Thrift C# generator.
namespace TrapInfo.Thrift
{
    /// <summary>
    /// Server names (020) and client names (007) share values: ADDED = Success, OK = PublicUser,
    /// UPDATED = UpdateUser. ERROR has no client name.
    /// </summary>
    public enum Status
    {
        ERROR = 0,
        ADDED = 1,
        OK = 2,
        UPDATED = 3,
        Success = 1,
        PublicUser = 2,
        UpdateUser = 3,
    }
}
