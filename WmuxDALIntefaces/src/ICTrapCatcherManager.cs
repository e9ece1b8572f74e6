using WmuxCommonCS;
using WmuxDALCommon;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Public for catching traps and change their layout.
    /// This interface should be implemented by any class that want catch
    /// traps.
    /// </summary>
    public interface ICTrapCatcherManager
    {
        /// <summary>
        /// Local, Remote and their IP addresses are write-only; they can be set but not read back.
        /// </summary>
        string Local { set; }

        string Remote { set; }

        string LocalIP { set; }

        string RemoteIP { set; }

        int Counter { get; set; }

        int TrapPort { get; }
        
        /// <summary>
        /// This event should be fired any manager recieved new trap.
        /// </summary>
        event RecievedTrapEventHandler RecievedTrap;

        /// <summary>
        /// There are two open methods, one per catcher kind, but a single CloseSNMPCatcher for
        /// both.
        /// </summary>
        bool OpenSNMPServiceCatcher(string p_localAddress, GlobalConsts.eProjectType p_projectType, string p_prefix);

        bool OpenDartSNMPCatcher(string p_localAddress, GlobalConsts.eProjectType p_projectType, string p_prefix);

        void CloseSNMPCatcher();

        /// <summary>
        /// Declared without IDisposable, so a using statement cannot call it; call it explicitly.
        /// </summary>
        void Dispose();

        /// <summary>
        /// Each factory returns a catcher for the given prefix.
        /// </summary>
        ITrapCatcher GetInstanceTrapCatcherService(string prefix);

        ITrapCatcher GetInstanceTrapCatcherDart(string prefix);
    }
}
