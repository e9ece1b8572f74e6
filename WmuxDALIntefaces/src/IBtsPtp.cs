/*
 * A BTS that is also a remote, state-driven device with Linux backup and restore.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IBtsPtp : IBts, IRemoteDevice, IRemoteStateDriven, ILinuxBackupRestore
    {
        bool IsCpeReplaceAllowed { get; }
    }
}
