/*
 * Translates between HSS operating-state enum values and their localized display texts in a
 * single-value WPF binding. Convert picks a resource string for each state. ConvertBack reverses
 * this and accepts either that same text or a numeric string from "1" to "7".
 */
using System;
using System.Windows.Data;
using System.Globalization;
using WmuxCommonCS;
using System.Windows;

namespace WmuxDALCommon.Converters
{
    [ValueConversion(typeof(GlobalConsts.eHSSOperatingStates), typeof(String))]
    public class HssOpStatesConverter : IValueConverter
    {
        

        #region IValueConverter Members

        /// <summary>
        /// The value must be a boxed eHSSOperatingStates; any other type throws on the cast. A
        /// state without a case is shown as an empty string.
        /// </summary>
        public object Convert(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            switch ((GlobalConsts.eHSSOperatingStates) value)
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
                    return GlobalResource.hssTxtIsu;
                default:
                    return string.Empty;
            }
        }


        /// <summary>
        /// Each state is matched against two forms, so this works for bound text and for raw
        /// numeric codes alike: "3" or the hssTxtHSM text both give ungenStateHotStandby. The
        /// checks run in order, so if two resource texts were equal the first match would win. Any
        /// unmatched input, including the empty string from Convert's default, falls back to
        /// ungenStateNotSupported. A null value throws on ToString.
        /// </summary>
        public object ConvertBack(object value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {
            var opState = value.ToString();
            if (opState.Equals("1") || opState.Equals(GlobalResource.genTxtNotSupported))
                return GlobalConsts.eHSSOperatingStates.ungenStateNotSupported;
            if (opState.Equals("2") || opState.Equals(GlobalResource.hssTxtInu))
                return GlobalConsts.eHSSOperatingStates.ungenStateInu;
            if (opState.Equals("3") || opState.Equals(GlobalResource.hssTxtHSM))
                return GlobalConsts.eHSSOperatingStates.ungenStateHotStandby;
            if (opState.Equals("4") || opState.Equals(GlobalResource.hssTxtHscCt))
                return GlobalConsts.eHSSOperatingStates.ungenStateHscTx;
            if (opState.Equals("5") || opState.Equals(GlobalResource.hssTxtHscDt))
                return GlobalConsts.eHSSOperatingStates.ungenStateHscRx;
            if (opState.Equals("6") || opState.Equals(GlobalResource.hssTxtGss))
                return GlobalConsts.eHSSOperatingStates.ungenStateSyncGpsTx;
            if (opState.Equals("7") || opState.Equals(GlobalResource.hssTxtIsu))
                return GlobalConsts.eHSSOperatingStates.ungenStateIsu;
            return GlobalConsts.eHSSOperatingStates.ungenStateNotSupported;
        }

        #endregion

    }
}
