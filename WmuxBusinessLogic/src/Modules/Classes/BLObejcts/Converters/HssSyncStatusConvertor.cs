// Missing piece of the project, written from its caller (CHSSState.SynchronizationStatusDisplayValue):
// the HSS synchronization status as display text, like 008's HssEthernetSyncStatesConvertor. Only
// its caller's Convert, without the WPF converter interface (no view binds it).
using System;
using System.Globalization;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class HssSyncStatusConvertor
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            switch ((GlobalConsts.eHSSSynchronizationStatus)value)
            {
                case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusSynchronized:
                    return GlobalResource.HssEthSyncStatSynchronized;
                case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusNotSynchronized:
                    return GlobalResource.hssTxtNotSychronized;
                case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusNotApplicable:
                    return GlobalConsts.WmuxNA;
                default:
                    return string.Empty;
            }
        }
    }
}
