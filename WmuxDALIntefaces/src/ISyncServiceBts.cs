/*
 * Bindable, cloneable base-station sync service state. It holds TC and SyncE states, an SSM
 * generation switch, the selected reference clock with its list of choices, an IsSupported flag
 * and Clear.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using LogoFX.Data;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALIntefaces
{
    public interface ISyncServiceBts : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>, IClonable<ISyncServiceBts>
    {
        SyncSrvStates TcState { get; set; }
        SyncSrvStates SyncEState { get; set; }
        bool SsmGenerationEnabled { get; set; }
        string ReferenceClock { get; set; }
        List<string> ReferenceClockList { get; }
        bool IsSupported { get; }
        void Clear();
    }
}
