/*
 * Read-only SyncE and 1588 TC performance states, held as a bindable model.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALIntefaces
{
    public interface ISyncServiceCpe : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        SyncSrvSyncEPerfStates SyncEPerformance { get; }
        SyncSrv1588TcPerfStates TcPerformance { get; }
    }
}
