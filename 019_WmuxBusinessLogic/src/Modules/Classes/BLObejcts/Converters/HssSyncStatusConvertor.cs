// Missing piece of the project, written from its caller (CHSSState.SynchronizationStatusDisplayValue):
// the HSS synchronization status as display text, like 008's HssEthernetSyncStatesConvertor.
using System;
using System.Globalization;
using System.Windows.Data;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    [ValueConversion(typeof(GlobalConsts.eHSSSynchronizationStatus), typeof(String))]
    public class HssSyncStatusConvertor : IValueConverter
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

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
