/*
 * WPF value converters that turn device enum values and ratio numbers into display text, booleans
 * or Visibility values for bindings, and map edited values back. Each converter reads the
 * binding's ConverterParameter to pick a mode, so one class can serve several bindings, and a
 * missing or unrecognized parameter leads to that converter's fallback value. Display text comes
 * from GlobalResource, and the ConvertBack methods that turn text into enums compare against those
 * same resource strings, so they rely on the strings being distinct.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using Caliburn.Micro;

namespace WmuxCommonCS
{
    /// <summary>
    /// Maps an eAdminState to localized enabled or disabled text, or to a bool when the parameter
    /// is "bool", so one converter can serve both text labels and checkbox bindings.
    /// </summary>
    public class AdminStateConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The empty string is the result when the value is not an eAdminState, or when it is a
            // state other than enabled or disabled in text mode.
            string str = string.Empty;
            if (value is GlobalConsts.eAdminState)
            {
                GlobalConsts.eAdminState state = (GlobalConsts.eAdminState)value;
                bool isBool = false;
                // The parameter is compared through ToString with an ordinal, case-sensitive
                // match, so only the exact text "bool" turns on boolean mode.
                if (parameter != null && parameter.ToString().Equals("bool"))
                {
                    isBool = true;
                }

                switch (state)
                {
                    case GlobalConsts.eAdminState.eEnabled:
                        if (isBool)
                        {
                            return true;
                        }

                        str = GlobalResource.genTxtEnabled;
                        break;
                    case GlobalConsts.eAdminState.eDisabled:
                        if (isBool)
                        {
                            return false;
                        }

                        str = GlobalResource.genTxtDisabled;
                        break;
                    // In boolean mode any other state reads as false, so a checkbox shows
                    // unchecked; in text mode the switch leaves the empty string.
                    default:
                        if (isBool)
                        {
                            return false;
                        }
                        break;
                }
            }

            return str;
        }

        /// <summary>
        /// Expects a boxed bool. True maps to eEnabled and false to eDisabled, so no other admin
        /// state can ever be written back.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            bool isEnabled = (bool)value;
            return isEnabled ? GlobalConsts.eAdminState.eEnabled : GlobalConsts.eAdminState.eDisabled;
        }
    }

    /// <summary>
    /// Supports a group of radio buttons, each bound with the parameter "mimo", "diversity" or
    /// "auto_select". Convert gives true only to the button whose parameter matches the current
    /// mode.
    /// </summary>
    [ValueConversion(typeof(GlobalConsts.eAntennaTxMode), typeof(string))]
    public class AntennaModeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The null check must come before the enum cast, because unboxing null throws.
            if ((parameter != null) && (parameter is string) && (value != null))
            {
                // Modes with no case here, such as eNone, leave the switch and give false, so no
                // button is checked.
                switch ((GlobalConsts.eAntennaTxMode)value)
                {
                    case GlobalConsts.eAntennaTxMode.eMimo:
                        {
                            if (parameter.ToString().Equals("mimo"))
                            {
                                return true;
                            }
                        }

                        break;
                    case GlobalConsts.eAntennaTxMode.eDiversity:
                        {
                            if (parameter.ToString().Equals("diversity"))
                            {
                                return true;
                            }
                        }

                        break;
                    case GlobalConsts.eAntennaTxMode.eAutoSelection:
                        {
                            if (parameter.ToString().Equals("auto_select"))
                            {
                                return true;
                            }
                        }

                        break;
                }

                return false;
            }

            return false;
        }

        /// <summary>
        /// When a radio button is unchecked it sends false. Returning Binding.DoNothing leaves the
        /// source alone, so only the newly checked button writes a mode, and the button being
        /// cleared cannot overwrite it.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if ((value is bool) && !(bool)value)
            {
                return Binding.DoNothing;
            }

            if ((parameter != null) && (parameter is string))
            {
                switch (parameter.ToString())
                {
                    case "mimo":
                        {
                            return GlobalConsts.eAntennaTxMode.eMimo;
                        }

                    case "diversity":
                        {
                            return GlobalConsts.eAntennaTxMode.eDiversity;
                        }

                    case "auto_select":
                        {
                            return GlobalConsts.eAntennaTxMode.eAutoSelection;
                        }
                }
            }

            // A true value with a null or unrecognized parameter writes eNone.
            return GlobalConsts.eAntennaTxMode.eNone;
        }
    }

    /// <summary>
    /// Formats a downlink ratio, and the parameter picks the format. The formats read the number on
    /// different scales: some treat it as a percent from 0 to 100, others as tenths of a percent
    /// from 0 to 1000.
    /// </summary>
    public class AsymmetricRatioValueConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Without a string parameter the value passes through unchanged.
            if ((parameter == null) || !(parameter is string))
            {
                return value;
            }

            if (value == null)
            {
                return value;
            }

            // Any numeric type is widened to double here, so an int 600 becomes 600.0.
            double dlRatio = System.Convert.ToDouble(value);
            switch ((string)parameter)
            {
                case "AsymmetricValue":
                    // Tenths of a percent to percent: 600 becomes 60.
                    return dlRatio / 10; // convert from UX to cgf
                case "Presentation":
                    // Reads the value as a percent: 60 gives "60.0% / 40.0%". string.Format uses
                    // the current culture, so the decimal separator follows the thread culture.
                    return string.Format("{0:0.0}% / {1:0.0}%", dlRatio, 100 - dlRatio);
                case "NoUnits":
                    // Reads the value in tenths of a percent: 600 gives "60.0 / 40.0".
                    return string.Format("{0:0.0} / {1:0.0}", dlRatio / 10, (1000 - dlRatio) / 10);
                case "PresentationBe":
                    return string.Format("{0:0.0}% / {1:0.0}%", dlRatio, 100 - dlRatio);
                case "NoUnitsForBe":
                    // The complement comes first here: 30 gives "70.0 / 30.0".
                    return string.Format("{0:0.0} / {1:0.0}", 100 - dlRatio, dlRatio);
                case "ByWords":
                    // Two lines on the tenths scale: 600 gives "Downlink Ratio 60.0%" and then
                    // "Uplink Ratio 40.0%".
                    return string.Format("Downlink Ratio {0:0.0}% " + Environment.NewLine + "Uplink Ratio {1:0.0}%", dlRatio / 10, (1000 - dlRatio) / 10);
                case "ByWordsForBe":
                    // Only an exact 100.0 or 0.0 gets a single-type label; anything in between,
                    // such as 99.9, gives "Mixed CIR/BE".
                    if (dlRatio.Equals(100))
                    {
                        return "BE Only"; 
                    }

                    if (dlRatio.Equals(0))
                    {
                        return "CIR Only"; 
                    }

                    return "Mixed CIR/BE"; 
            }

            // An unrecognized parameter returns the ratio as a double, not in its original boxed
            // type.
            return dlRatio;
        }

        /// <summary>
        /// Expects a boxed double percent and ignores the parameter, which makes it the inverse of
        /// the "AsymmetricValue" scaling. The value is multiplied by 10 and truncated to int before
        /// GlobalMethods.GetRounded, so 60.37 becomes 603.7 and then 603 before rounding. Anything
        /// below one tenth is dropped by the truncation, not rounded.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double dlRat = (double)value;
            dlRat *= 10;
            int dlInt = (int)dlRat;
            return GlobalMethods.GetRounded(dlInt, GlobalMethods.eRoundTypes.Near);
        }
    }

    /// <summary>
    /// A single converter for several HSS enums. The parameter names which enum the value holds and
    /// whether the output is text or a Visibility.
    /// </summary>
    public class HssEnumsConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A null value or null parameter passes through unchanged.
            if ((value == null) || (parameter == null))
            {
                return value;
            }

            string paramStr = parameter.ToString();

            switch (paramStr)
            {
                case "state":
                    // Zero is tested by unboxing to int before the enum cast, so a raw 0 shows the
                    // not-supported text whatever enum member, if any, has that value.
                    if ((int)value == 0)
                    {
                        return GlobalResource.genTxtNotSupported;
                    }

                    // States with no case here break out of the switch, and the original value is
                    // returned.
                    switch ((GlobalConsts.eHSSOperatingStates)value)
                    {
                        case GlobalConsts.eHSSOperatingStates.HSM: return GlobalResource.hssTxtHSM;
                        case GlobalConsts.eHSSOperatingStates.HSCCT: return GlobalResource.hssTxtHscCt;
                        case GlobalConsts.eHSSOperatingStates.INU: return GlobalResource.hssTxtInu;
                        case GlobalConsts.eHSSOperatingStates.ISU: return GlobalResource.hssTxtIsu;
                        case GlobalConsts.eHSSOperatingStates.HSCDT: return GlobalResource.hssTxtHscDt;
                        case GlobalConsts.eHSSOperatingStates.NotSupported: return GlobalResource.genTxtNotSupported;
                        case GlobalConsts.eHSSOperatingStates.GSS: return GlobalResource.hssTxtGsu;
                    }

                    break;
                case "sync":
                    // A zero synchronization status shows the shared WmuxNA text.
                    if ((int)value == 0)
                    {
                        return GlobalConsts.WmuxNA;
                    }

                    switch ((GlobalConsts.eHSSSynchronizationStatus)value)
                    {
                        case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusSynchronized:
                            return GlobalResource.hssTxtSychronized;
                        case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusNotSynchronized:
                            return GlobalResource.hssTxtNotSychronized;
                        case GlobalConsts.eHSSSynchronizationStatus.eHSSSynchStatusNotApplicable:
                            return GlobalConsts.WmuxNA;
                    }

                    break;

                case "pulseStatus":
                    if ((int)value == 0)
                    {
                        // Zero shows blank, the same as eHSSHEPDNotDefined.
                        return string.Empty;
                    }

                    switch ((GlobalConsts.eHSSExtPulsesDetectionStatus)value)
                    {
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDNotDefined:
                            return string.Empty;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDNotDetected:
                            return GlobalResource.hssTxtNotDetected;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDGenerating:
                            return GlobalResource.hssTxtGenerating;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDGeneratingAndDetected:
                            return GlobalResource.hssTxtGeneratingAndDetected;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDGeneratingAndImproperDetected:
                            return GlobalResource.hssTxtGeneratingAndImproper;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDImproperDetected:
                            return GlobalResource.hssTxtImproper;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDDetected:
                            return GlobalResource.hssTxtDetected;
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.eHSSHEPDMultipleSourcesDetected:
                            return GlobalResource.hssTxtMultipleSource;
                    }

                    break;

                case "pulseType":
                    // Pulse types A to F are shown as literal letters, not resource text. Zero
                    // shows WmuxNA.
                    if ((int)value == 0)
                    {
                        return GlobalConsts.WmuxNA;
                    }

                    switch ((GlobalConsts.eHSSExtPulseTypes)value)
                    {
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeA: return "A";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeB: return "B";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeC: return "C";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeD: return "D";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeE: return "E";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTypeF: return "F";
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTNotApplicable: return GlobalConsts.WmuxNA;
                        case GlobalConsts.eHSSExtPulseTypes.eHSSEPTNotDefined: return string.Empty;
                    }

                    break;

                // Visible only for HSCCT and HSCDT; zero and every other state collapse. Each
                // branch returns, so there is no break.
                case "state_ct_visibility":
                    if ((int)value == 0)
                    {
                        return Visibility.Collapsed;
                    }

                    switch ((GlobalConsts.eHSSOperatingStates)value)
                    {
                        case GlobalConsts.eHSSOperatingStates.HSCCT:
                        case GlobalConsts.eHSSOperatingStates.HSCDT:
                            return Visibility.Visible;
                        case GlobalConsts.eHSSOperatingStates.HSM:
                            return Visibility.Collapsed;
                        default:
                            return Visibility.Collapsed;
                    }

                // The mirror of the previous case: visible only for HSM.
                case "state_hsm_visibility":
                    if ((int)value == 0)
                    {
                        return Visibility.Collapsed;
                    }

                    switch ((GlobalConsts.eHSSOperatingStates)value)
                    {
                        case GlobalConsts.eHSSOperatingStates.HSM:
                            return Visibility.Visible;

                        case GlobalConsts.eHSSOperatingStates.HSCCT:
                        case GlobalConsts.eHSSOperatingStates.HSCDT:
                            return Visibility.Collapsed;
                        default:
                            return Visibility.Collapsed;
                    }

                // This case has no zero test. The value is cast and compared with NotSupported
                // directly, and the element is visible only on a match.
                case "state_supported_visibility":

                    GlobalConsts.eHSSOperatingStates tmpstate = (GlobalConsts.eHSSOperatingStates)value;
                    if (tmpstate == GlobalConsts.eHSSOperatingStates.NotSupported)
                    {
                        return Visibility.Visible;
                    }

                    return Visibility.Collapsed;
            }

            // An unrecognized parameter returns the value unchanged.
            return value;
        }

        /// <summary>
        /// Only the "state" parameter is handled. It expects a non-null string and maps the HSM,
        /// HSC CT and HSC DT texts back by comparing them with the GlobalResource strings. Any
        /// other text or parameter returns the input unchanged.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string val = value as string;
            string paramStr = parameter.ToString();
            if (paramStr == "state")
            {
                if (val.Equals(GlobalResource.hssTxtHSM))
                {
                    return GlobalConsts.eHSSOperatingStates.HSM;
                }

                if (val.Equals(GlobalResource.hssTxtHscCt))
                {
                    return GlobalConsts.eHSSOperatingStates.HSCCT;
                }

                if (val.Equals(GlobalResource.hssTxtHscDt))
                {
                    return GlobalConsts.eHSSOperatingStates.HSCDT;
                }
            }

            return value;
        }
    }

    /// <summary>
    /// A multi-binding converter in which values[0] holds the LAN enum and the parameter says which
    /// enum it is: "current", "desired" or "failure". Several members of different enums share the
    /// same resource text, so ConvertBack needs the parameter to tell them apart.
    /// </summary>
    public class LanDesiredModeEnumConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType,	object parameter, CultureInfo culture)
        {
            // The parameter must be non-null, since ToString is called on it directly.
            if (parameter.ToString().Equals("current"))
            {
                GlobalConsts.eLanCurrentStatus value = (GlobalConsts.eLanCurrentStatus)values[0];
                switch (value)
                {
                    case GlobalConsts.eLanCurrentStatus.eLANCurHalfDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_HD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurHalfDuplex100Mbps:
                        return GlobalResource.genMsg_WmuxLAN100_HD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurFullDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_FD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurFullDuplex100Mbps:
                        return GlobalResource.genMsg_WmuxLAN100_FD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurFullDuplex1Gbps:
                        return GlobalResource.genMsg_WmuxLAN1G_FD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurHalfDuplex1Gbps:
                        return GlobalResource.genMsg_WmuxLAN1G_HD;
                    case GlobalConsts.eLanCurrentStatus.eLANCurNotConnected:
                        return GlobalResource.genMsg_WmuxLANNotConnected;
                }
            }
            else if (parameter.ToString().Equals("desired"))
            {
                GlobalConsts.eLanDesiredStatus value = (GlobalConsts.eLanDesiredStatus)values[0];
                switch (value)
                {
                    case GlobalConsts.eLanDesiredStatus.eLANDesHalfDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_HD;
                    case GlobalConsts.eLanDesiredStatus.eLANDesHalfDuplex100Mbps:
                        return GlobalResource.genMsg_WmuxLAN100_HD;
                    case GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_FD;
                    case GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex100Mbps:
                        return GlobalResource.genMsg_WmuxLAN100_FD;
                    case GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex1Gbps:
                        return GlobalResource.genMsg_WmuxLAN1G_FD;
                    case GlobalConsts.eLanDesiredStatus.eLANDesAuto:
                        return GlobalResource.genMsg_WmuxLANAutoDetect;
                    case GlobalConsts.eLanDesiredStatus.eLANCurAutoSense100Mbps:
                        return GlobalResource.genMsg_WmuxLANAutoSense;
                    // For the disabled mode, an optional second bound value, cast to bool, picks
                    // the data-variant text. With a single binding, or when that value is false,
                    // the plain disabled text is used.
                    case GlobalConsts.eLanDesiredStatus.eLANDesDisable:
                        if (values.Length > 1)
                        {
                            bool showData = (bool)values[1];
                            if (showData)
                            {
                                return GlobalResource.genMsg_WmuxLANDisabledData;
                            }
                        }
                        return GlobalResource.genMsg_WmuxLANDisabled;
                    case GlobalConsts.eLanDesiredStatus.eLANDesDisablePoe:
                        return GlobalResource.genMsg_WmuxLANDisabledPoe;
                }
            } 
            else if (parameter.ToString().Equals("failure"))
            {
                GlobalConsts.eLanFAStatus value = (GlobalConsts.eLanFAStatus)values[0];
                switch (value)
                {
                    case GlobalConsts.eLanFAStatus.eLANDesFullDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_FD;
                    case GlobalConsts.eLanFAStatus.eLANDesHalfDuplex10Mbps:
                        return GlobalResource.genMsg_WmuxLAN10_HD;
                    case GlobalConsts.eLanFAStatus.eLANDesNoAction:
                        return GlobalResource.genMsg_WmuxLANNoAction;
                    case GlobalConsts.eLanFAStatus.eLANDesDisconnected:
                        return GlobalResource.genMsg_WmuxLANDisabled;
                }
            }

            // An enum value with no case, or an unrecognized parameter, returns the raw first
            // value.
            return values[0];
        }

        /// <summary>
        /// Returns a one-element array, meant for the first binding, which holds the enum.
        /// </summary>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter,	CultureInfo culture)
        {
            string val = value as string;
            // Null, non-string or blank input falls back to eLANDesAuto.
            if (string.IsNullOrWhiteSpace(val))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesAuto };
            }

            // This text is shared by the desired and failure enums, and the parameter chooses
            // between them. With any other parameter the checks below continue and end at the
            // eLANDesAuto default.
            if (val.Equals(GlobalResource.genMsg_WmuxLAN10_HD))
            {
                if (parameter.ToString().Equals("desired"))
                {
                    return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesHalfDuplex10Mbps }; 
                }
                else if (parameter.ToString().Equals("failure"))
                {
                    return new object[] { GlobalConsts.eLanFAStatus.eLANDesHalfDuplex10Mbps };
                }
            } 
            
            // The 100 Mbps and 1 Gbps texts map to the desired enum whatever the parameter is.
            if (val.Equals(GlobalResource.genMsg_WmuxLAN100_HD))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesHalfDuplex100Mbps };
            } 
            
            if (val.Equals(GlobalResource.genMsg_WmuxLAN10_FD))
            {
                if (parameter.ToString().Equals("desired"))
                {
                    return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex10Mbps };
                }
                else if (parameter.ToString().Equals("failure"))
                {
                    return new object[] { GlobalConsts.eLanFAStatus.eLANDesFullDuplex10Mbps };
                }
            } 
            
            if (val.Equals(GlobalResource.genMsg_WmuxLAN100_FD))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex100Mbps };
            }
            
            if (val.Equals(GlobalResource.genMsg_WmuxLAN1G_FD))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesFullDuplex1Gbps };
            }
            
            if (val.Equals(GlobalResource.genMsg_WmuxLANAutoDetect))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesAuto };
            }
            
            // The disabled text is checked only in the else branch, which runs when the text is
            // not the auto-sense text.
            if (val.Equals(GlobalResource.genMsg_WmuxLANAutoSense))
            {
                return new object[] { GlobalConsts.eLanDesiredStatus.eLANCurAutoSense100Mbps };
            } 
            else if (val.Equals(GlobalResource.genMsg_WmuxLANDisabled))
            {
                // "desired" gives eLANDesDisable and "failure" gives eLANDesDisconnected, matching
                // the two Convert cases that produce this text.
                if (parameter.ToString().Equals("desired"))
                {
                    return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesDisable };
                }
                else if (parameter.ToString().Equals("failure"))
                {
                    return new object[] { GlobalConsts.eLanFAStatus.eLANDesDisconnected };
                }
            }
            
            // The PoE-disabled text maps back only when the parameter is "desired"; otherwise it
            // falls to the default.
            if (val.Equals(GlobalResource.genMsg_WmuxLANDisabledPoe))
            {
                if (parameter.ToString().Equals("desired"))
                {
                    return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesDisablePoe };
                }
            }
            else if (val.Equals(GlobalResource.genMsg_WmuxLANDisabledData))
            {
                // The data-variant text also maps to eLANDesDisable, because Convert shows it for
                // that same mode when the second value is true. Both disabled texts therefore
                // round-trip to one enum member.
                if (parameter.ToString().Equals("desired"))
                {
                    return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesDisable };
                }
            }
            
            // The no-action text maps to the failure enum whatever the parameter is.
            if (val.Equals(GlobalResource.genMsg_WmuxLANNoAction))
            {
                return new object[] { GlobalConsts.eLanFAStatus.eLANDesNoAction };
            }

            // Text that matches none of the checks above, including texts that only Convert
            // produces, such as the 1 Gbps half-duplex text, returns eLANDesAuto.
            return new object[] { GlobalConsts.eLanDesiredStatus.eLANDesAuto };
        }
    }
}
