/*
 * Builds the display text for an HSS operating state in a multi-binding. When the state is ISU, it
 * appends the ISU role text from IsuStateConverter. values[0] must be the operating state and
 * values[1] the ISU state; both are cast directly, so a missing or differently typed value throws.
 * The other states map to the same resource texts as HssOpStatesConverter.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;
using System.Windows;

namespace WmuxDALCommon.Converters
{
    public class HssOpStateWithIsuStateMultiConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var opState = (GlobalConsts.eHSSOperatingStates)values[0];
            var isuState = (GlobalConsts.IsuState)values[1];
            var cConverter = new IsuStateConverter();
            var isuDescription = string.Empty;
            // The description starts with a space so it can be joined straight after the ISU
            // label; for NotIsu it stays empty.
            if (isuState != GlobalConsts.IsuState.NotIsu)
                isuDescription = " " + cConverter.Convert(isuState, null, null, null);

            switch (opState)
            {
                case GlobalConsts.eHSSOperatingStates.ungenStateNotSupported:
                    return GlobalResource.genTxtNotSupported;
                case GlobalConsts.eHSSOperatingStates.ungenStateInu:
                    return GlobalResource.hssTxtInu;
                case GlobalConsts.eHSSOperatingStates.ungenStateHotStandby:
                    return GlobalResource.hssTxtHSM;
                case GlobalConsts.eHSSOperatingStates.ungenStateHscTx:
                    return GlobalResource.hssTxtHscCt;
                case GlobalConsts.eHSSOperatingStates.ungenStateHscRx:
                    return GlobalResource.hssTxtHscDt;
                case GlobalConsts.eHSSOperatingStates.ungenStateSyncGpsTx:
                    return GlobalResource.hssTxtGss;
                case GlobalConsts.eHSSOperatingStates.ungenStateIsu:
                    // For example, ISU state ISUActive yields hssTxtIsu followed by " Active".
                    return GlobalResource.hssTxtIsu + isuDescription;
                default:
                    return string.Empty;
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
