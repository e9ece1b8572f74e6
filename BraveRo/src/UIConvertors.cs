using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Data;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media;
using System.Globalization;
using WmuxDALIntefaces;
using WmuxCommonCS;
using System.Windows.Controls.Primitives;
using System.Linq.Expressions;


namespace BraveRo
{
    /// <summary>
    /// Converter for converting OEM customization object
    /// </summary>
    public class OemConverter : IValueConverter
    {
        #region Fields & Properties

        static readonly string URL_ENTRY = "URL";
        static readonly string REG_KEY_PREFIX = @"SOFTWARE\";
        private static readonly string PATH = @"pack://application:,,,/BraveRo;component\Resources/";

        /// <summary>
        /// Gets path of WBB logo.
        /// If WBB logo does not exists, return null.
        /// </summary>
        private String WbbLogo
        {
            get
            {
                if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + @"\Files\mainlogo.png"))
                    return AppDomain.CurrentDomain.BaseDirectory + @"\Files\mainlogo.png";
                // Null, not a default image, when mainlogo.png is absent.
                return null;
            }
        }

        /// <summary>
        /// Gets WBB link manager URL.
        /// If error occurs, return empty string.
        /// </summary>
        private String WbbUrl
        {
            get
            {
                try
                {
                    bool result;
                    // Any lookup failure, a missing key, or an exception leads to an empty link
                    // rather than an error.
                    string WbbUrl = GetRegistryValues(URL_ENTRY, "WBB", "Link Manager", out result);
                    return result ? WbbUrl : "";
                }
                catch (Exception e)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(e.StackTrace, e.Message);
                    return "";
                }
            }
        }

        /// <summary>
        /// Gets path of WBB login page logo.
        /// If WBB login screen logo does not exists, return the default about background.
        /// </summary>
        private string WbbAboutBackground
        {
            get
            {
                if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + @"\Files\logo.png"))
                    return AppDomain.CurrentDomain.BaseDirectory + @"\Files\logo.png";
                //set default wbb login pic
                return PATH + "Images/AboutNoTxt.png";
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Converts main logo, area button image, and login screen logo OEM customization paths.
        /// </summary>
        /// <param name="value">The variable to convert.</param>
        /// <param name="targetType"></param>
        /// <param name="parameter">"aboutBg" - sets background image, "aboutLink" - hyperlink of company, "mainLogo"</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value != null && value is String && parameter != null)
            {
                switch (value.ToString())
                {
                    case "RENRELOR":
                        // parameter is compared with object.Equals, so only a string parameter can
                        // match. An unmatched parameter breaks out, and the brand string itself is
                        // returned.
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/RENRELOR_about.PNG";
                        else if (parameter.Equals("aboutLink"))
                            return "www.vendor.example";
                        else if (parameter.Equals("mainLogo"))
                            return PATH + "Images/RENRELOR_logo.png";
                        break;
                    case "NOKIA":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/AboutNoTxt.png";
                        else if (parameter.Equals("aboutLink"))
                            return "www.partner-one.example";
                        else if (parameter.Equals("mainLogo"))
                            return PATH + "Images/CraftTerminal_logo.png";
                        break;
                    case "Jalvelin":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/AboutNoTxt.png";
                        else if (parameter.Equals("aboutLink"))
                            return "www.partner-two.example";
                        else if (parameter.Equals("mainLogo"))
                            return null;
                        break;
                    case "RAD data communications":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/AboutNoTxt.png";
                        else if (parameter.Equals("aboutLink"))
                            return "www.partner-three.example";
                        else if (parameter.Equals("mainLogo"))
                            return null;
                        break;
                    case "Lanvoro":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/Lanvoro_about.PNG";
                        else if (parameter.Equals("aboutLink"))
                            return "www.partner-four.example";
                        else if (parameter.Equals("mainLogo"))
                            return PATH + "Images/Lanvoro_logo.png";
                        break;
                    case "MRL":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/AboutNoTxt.png";
                        else if (parameter.Equals("aboutLink"))
                            return "";
                        else if (parameter.Equals("mainLogo"))
                            return null;
                        break;
                    case "WBB":
                        // This brand's images come from files beside the executable, and its link
                        // comes from the registry, instead of fixed resources.
                        if (parameter.Equals("aboutBg"))
                            return WbbAboutBackground;
                        else if (parameter.Equals("aboutLink"))
                            return WbbUrl;
                        else if (parameter.Equals("mainLogo"))
                            return WbbLogo;
                        break;
                    case "NSN":
                        if (parameter.Equals("aboutBg"))
                            return PATH + "Images/AboutNoTxt.png";
                        else if (parameter.Equals("aboutLink"))
                            return "www.partner-five.example";
                        else if (parameter.Equals("mainLogo"))
                            return null;
                        break;
                    default:
                        // Unknown brand names pass through unchanged.
                        return value;
                }
            }
            return value;
        }

        /// <summary>
        /// Not supported.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        private string GetRegistryValues(string entryName, string company, string managerName, out bool result)
        {
            string registryValue = "";

            try
            {
                result = false;
                Microsoft.Win32.RegistryKey rk = null;
                //remove whitespaces
                managerName = managerName.Replace(" ", "");

                // Reads under HKEY_CURRENT_USER, in "SOFTWARE\<company>\<managerName>" with the
                // spaces removed, so "Link Manager" becomes "LinkManager".
                string subKey = REG_KEY_PREFIX + company + @"\" + managerName;
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subKey);
                if (rk != null)
                {
                    // A missing entry reads as the empty-string default, so result only reports
                    // that the key exists, not that the entry does.
                    registryValue = rk.GetValue(entryName, "").ToString();
                    result = true;
                }

                return registryValue;
            }
            catch (Exception e)
            {
                WmuxCommonCS.ErrorLogger.addToLog(e.StackTrace, e.Message);
                result = false;
                return registryValue;
            }
        }
        #endregion
    }

    /// <summary>
    /// Converter for converting Enum values to string.
    /// 
    ///     For intervals:
    ///     To choose a class to convert from, set the parameter to "Interval".
    ///     
    ///     For direction Enum:
    ///     To choose a class to convert from, set the parameter to "LinkType".
    /// 
    /// </summary>
    [ValueConversion(typeof(GlobalConsts.eUserType), typeof(string))]
    public class PerfMonEnumConverter : IValueConverter
    {
        /// <summary>
        /// Converts Enum value to string.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter">For Interval: "Interval", for LinkType: "LinkType".</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            //Convert for interval
            if (parameter.ToString().Equals("Interval"))
            {
                //convert enum to string
                switch ((PmInterval)value)
                {
                    case PmInterval.Interval15:
                        return GlobalResource.frmPerformanceMonitorTxt_rbtInterval15;
                    case PmInterval.IntervalDay:
                        return GlobalResource.frmPerformanceMonitorTxt_rbtIntervalDay;
                    case PmInterval.IntervalCurr:
                        return GlobalResource.frmPerformanceMonitorTxt_rbtIntervalCurr;
                    default:
                        return string.Empty;
                }
            }
            else if (parameter.ToString().Equals("LinkType")) //convert for linktype
            {
                switch ((PerfMonSite)value)
                {
                    case PerfMonSite.Ds:
                        return "Down Link ";
                    case PerfMonSite.DsAir:
                        return "Down Link Air";
                    case PerfMonSite.DsLan1:
                        return "Down Link LAN1";
                    case PerfMonSite.DsLan2:
                        return "Down Link LAN2";
                    case PerfMonSite.Us:
                        return "Up Link";
                    case PerfMonSite.UsAir:
                        return "Up Link Air";
                    case PerfMonSite.UsLan1:
                        return "Up Link LAN1";
                    case PerfMonSite.UsLan2:
                        return "Up Link LAN2";
                    default:
                        return string.Empty;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Not supported, always returns null.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Returns null rather than throwing, so a two-way binding gets null.
            return null;
        }
    }


    /// <summary>
    /// Converter for converting text with a prefix. Converts to text with a prefix.
    /// </summary>
    public class PrefixValueConverter : IValueConverter
    {
        /// <summary>
        /// Converts an input variable combined with a prefix, to a single string.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter">Prefix string to be added.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The parameter is placed before the value. For example, the parameter "Ch " with the
            // value 3 gives "Ch 3". If both are null, the result is an empty string.
            string result = String.Empty;
            if (parameter != null)
                result += parameter.ToString();

            if (value != null)
                result += value.ToString();

            return result;
        }

        /// <summary>
        /// Not supported.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }


    /// <summary>
    /// Converter for converting numeric protocols values (telnet, web, ssh) to boolean, and back.
    /// </summary>
    public class ProtocolConverter : IValueConverter
    {
        /// <summary>
        /// Converts a protocol value into a boolean. For instance: convert telnet to true if it's supported or optional(enabled).
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter">"telnet", "telnet_enabled", "web", "web_enabled", "web_ulc", "ssh", "strict_https" are only valid parameter options.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            //check that parameter not null, is a string, and that value is not null.
            if (parameter != null && parameter is string && value != null)
            {
                switch (parameter.ToString())
                {
                    case "telnet":
                        GlobalConsts.TelnetSupportState telnetparam;
                        // Undefined numbers are mapped to false here rather than being cast to an
                        // enum value that has no name.
                        if (!Enum.IsDefined(typeof(GlobalConsts.TelnetSupportState), value))
                            return false;

                        telnetparam = (GlobalConsts.TelnetSupportState)value;
                        if (telnetparam == GlobalConsts.TelnetSupportState.tnSupported || telnetparam == GlobalConsts.TelnetSupportState.tnOptEnabled)
                            return true;
                        return false;

                    case "telnet_enabled":
                        GlobalConsts.TelnetSupportState telnetenabled_param;

                        if (!Enum.IsDefined(typeof(GlobalConsts.TelnetSupportState), value))
                            return false;

                        telnetenabled_param = (GlobalConsts.TelnetSupportState)value;
                        // True for every defined state except the two optional ones, so the result
                        // is the reverse of the "telnet" case only for tnOptEnabled.
                        if (telnetenabled_param == GlobalConsts.TelnetSupportState.tnOptDisabled || telnetenabled_param == GlobalConsts.TelnetSupportState.tnOptEnabled)
                            return false;

                        return true;


                    case "web":
                        GlobalConsts.eWISupportState webState;

                        if (!Enum.IsDefined(typeof(GlobalConsts.eWISupportState), value))
                            return false;

                        webState = (GlobalConsts.eWISupportState)value;
                        if (webState == GlobalConsts.eWISupportState.OptEnabled
                            || webState == GlobalConsts.eWISupportState.OptMandotory)
                            return true;
                        return false;


                    case "web_enabled":
                        GlobalConsts.eWISupportState webEnabledState;

                        if (!Enum.IsDefined(typeof(GlobalConsts.eWISupportState), value))
                            return false;

                        webEnabledState = (GlobalConsts.eWISupportState)value;
                        // True for every defined state except OptDisabled and OptMandotory.
                        if (webEnabledState == GlobalConsts.eWISupportState.OptDisabled
                            || webEnabledState == GlobalConsts.eWISupportState.OptMandotory)
                            return false;
                        return true;

                    // Unlike the other parameters, this one returns display text for a selector.
                    // An undefined value still returns false, not text.
                    case "web_ulc":
                        GlobalConsts.eWISupportState webUlcState;

                        if (!Enum.IsDefined(typeof(GlobalConsts.eWISupportState), value))
                            return false;

                        webUlcState = (GlobalConsts.eWISupportState)value;

                        // Unlisted states show the HTTPS text, the same default that ConvertBack
                        // applies.
                        switch (webUlcState)
                        {
                            case GlobalConsts.eWISupportState.HttpsEnabled:
                                return GlobalResource.UlcWISupportStateHttps;
                            case GlobalConsts.eWISupportState.HttpEnabled:
                                return GlobalResource.UlcWISupportStateHttp;
                            case GlobalConsts.eWISupportState.HttpsAndHttpEnabled:
                                return GlobalResource.UlcWISupportStateHttpsAndHttp;
                            case GlobalConsts.eWISupportState.AllDisabled:
                                return GlobalResource.AllModesDisabled;
                            default:
                                return GlobalResource.UlcWISupportStateHttps;
                        }


                    case "ssh":
                        GlobalConsts.SshProtocol sshState;

                        if (!Enum.IsDefined(typeof(GlobalConsts.SshProtocol), value))
                            return false;

                        sshState = (GlobalConsts.SshProtocol)value;
                        if (sshState == GlobalConsts.SshProtocol.SshEnabled)
                            return true;
                        return false;

                    case "strict_https":
                        GlobalConsts.StrictHttpsSupportStates strictHttpsState;

                        if (!Enum.IsDefined(typeof(GlobalConsts.StrictHttpsSupportStates), value))
                            return false;

                        strictHttpsState = (GlobalConsts.StrictHttpsSupportStates)value;
                        if (strictHttpsState == GlobalConsts.StrictHttpsSupportStates.Enabled)
                            return true;
                        return false;
                }
            }
            // Also covers an unknown parameter, a non-string parameter or a null value.
            return false;
        }

        /// <summary>
        /// Converts back a boolean to a numeric protocol value (telnet, web, ssh).
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter">"telnet", "web", "web_ulc", "ssh", "strict_https" are only valid parameters.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (parameter != null && parameter is string)
            {
                bool newvalue = true;
                // Only "web_ulc" binds to a string (the selected mode text). Every other parameter
                // expects a bool, so the cast is skipped for that one case.
                if (!parameter.ToString().Equals("web_ulc"))
                    newvalue = (bool)value;

                // "telnet_enabled" and "web_enabled" have no case here and fall through to return
                // the value unchanged.
                switch (parameter.ToString())
                {
                    case "telnet":
                        // true gives tnSupported, which Convert maps back to true, so the check
                        // box round-trips. tnOptEnabled and tnOptDisabled are never produced here.
                        if (newvalue)
                            return GlobalConsts.TelnetSupportState.tnSupported;
                        else
                            return GlobalConsts.TelnetSupportState.tnNotSupported;

                    case "web":
                        // true gives OptEnabled and false gives NotSupported. Convert maps
                        // OptEnabled back to true and NotSupported to false.
                        if (newvalue)
                            return GlobalConsts.eWISupportState.OptEnabled;
                        else
                            return GlobalConsts.eWISupportState.NotSupported;

                    case "web_ulc":
                        string wiUlcSelected = value as string;
                        // Matched against the same resource strings that Convert returns, so the
                        // display text and the stored value stay in step. Unknown or null text
                        // falls back to HttpsEnabled, the same default Convert uses.
                        if (wiUlcSelected != null && wiUlcSelected.Equals(GlobalResource.UlcWISupportStateHttps))
                            return GlobalConsts.eWISupportState.HttpsEnabled;
                        else if (wiUlcSelected != null && wiUlcSelected.Equals(GlobalResource.UlcWISupportStateHttp))
                            return GlobalConsts.eWISupportState.HttpEnabled;
                        else if (wiUlcSelected != null && wiUlcSelected.Equals(GlobalResource.UlcWISupportStateHttpsAndHttp))
                            return GlobalConsts.eWISupportState.HttpsAndHttpEnabled;
                        else if (wiUlcSelected != null && wiUlcSelected.Equals(GlobalResource.AllModesDisabled))
                            return GlobalConsts.eWISupportState.AllDisabled;
                        else
                            return GlobalConsts.eWISupportState.HttpsEnabled; //default

                    case "ssh":
                        if (newvalue)
                            return GlobalConsts.SshProtocol.SshEnabled;
                        else
                            return GlobalConsts.SshProtocol.SshDisabled;

                    case "strict_https":
                        if (newvalue)
                            return GlobalConsts.StrictHttpsSupportStates.Enabled;
                        else
                            return GlobalConsts.StrictHttpsSupportStates.Disabled;


                }
            }
            return value;
        }
    }


    /// <summary>
    /// Converts a <see cref="eReadOnlyStates"/> value to a boolean read-only value.
    /// </summary>
    [ValueConversion(typeof(eReadOnlyStates), typeof(bool))]
    public class ReadOnlyModeConverter : IValueConverter
    {
        /// <summary>
        /// Maps a field name passed as the converter parameter to the one state flag that decides
        /// whether that field may be edited. Field names are matched case-sensitively.
        /// </summary>
        private static readonly Dictionary<string, WmuxDALIntefaces.eReadOnlyStates> _stateDict = new Dictionary<string, eReadOnlyStates>{
                                                                                                                                            {"BasicConfig", eReadOnlyStates.ConfigEditNotAllowed},
                                                                                                                                            {"Buzzer", eReadOnlyStates.OverridenBySchema},
                                                                                                                                            {"Licence", eReadOnlyStates.OverridenBySchema}};

        /// <summary>
        /// Converts the read-only state flags into a boolean telling whether the field is read-only.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter">Name of the field, looked up in the field specific states.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            eReadOnlyStates stateField = (eReadOnlyStates)value;

            //if none is set then it's enabled edit fields
            if (stateField == eReadOnlyStates.EnableEditEndUser)
            {
                return false;
            }

            // A null parameter becomes an empty key, which is never in _stateDict, so it follows
            // the unlisted-field rules.
            string paramStr = (parameter != null) ? parameter.ToString() : string.Empty;
            //check global states - all override the cpe specific ones
            if (((stateField & eReadOnlyStates.DisabledEndUser) > 0) ||
                ((stateField & eReadOnlyStates.DisabledOperator) > 0) ||
                ((stateField & eReadOnlyStates.DisabledAdministrator) > 0) ||
                ((stateField & eReadOnlyStates.DisabledSU) > 0) ||
                ((stateField & eReadOnlyStates.DisabledInstaller) > 0) ||
                ((stateField & eReadOnlyStates.DisabledAll) > 0))
            {
                return true;
            }

            //check cpe specific states
            if (((stateField & eReadOnlyStates.ConfigEditNotAllowed) > 0) && !_stateDict.ContainsKey(paramStr))
            {
                return true;
            }
            else if (_stateDict.ContainsKey(paramStr))
            {
                // A listed field is read-only unless the state carries that field's own flag. For
                // example, "Buzzer" with OverridenBySchema set in the state returns false
                // (editable), and without it returns true. Global Disabled flags were already
                // handled above, so this test never overrides them.
                return !((_stateDict[paramStr] & stateField) > 0);
            }

            // Reached only when no Disabled flag and no ConfigEditNotAllowed is set and the field
            // is unlisted; the field is then read-only.
            return true;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }
    }

   
    /// <summary>
    /// Converter class for the DataGrid Serial Number column.
    /// This is a MultiValueConvertor which takes as inputs the row item and the DataGrid, and calculates the row number in the DataGrid
    /// according to the index.
    /// </summary>
    public class RowNumberConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // values[0] must be the row item and values[1] the DataGrid. Any other second value
            // gives an empty string.
            object item = values[0];
            DataGrid grid = values[1] as DataGrid;
            if (grid != null)
            {
                // IndexOf gives -1 for an item that is not in the grid's items, so such a row
                // shows "0". The number follows the current order of grid.Items, so it is 1-based.
                int index = (grid.Items.IndexOf(item) + 1);
                return index.ToString();
            }
            return "";
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>
    /// Converter class for the RSS indicator border, to convert the RSS balance value to a colour or tooltip.
    /// </summary>
    public class RssBackgroundConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value != null && value is int)
            {
                int bal = (int)value;
                if (parameter != null && parameter.Equals("tooltipVisibility"))
                {
                     // A balanced value (0) hides the tooltip. Every other integer, including
                     // values outside -2..2, shows it, even though those values get an empty
                     // tooltip text below.
                     return (bal == 0) ? Visibility.Collapsed : Visibility.Visible;
                }
                
                switch (bal)
                {
                    case 0:
                        if (parameter != null && parameter.Equals("tooltip"))
                            return "";
                        return new SolidColorBrush(Colors.Transparent);
                    case -1:
                    case 1:
                        if (parameter != null && parameter.Equals("tooltip"))
                            return CRSSNotifier.RSS_BALANCE[bal + 2];
                        return new SolidColorBrush(Colors.Yellow);

                    case -2:
                    case 2:
                        if (parameter != null && parameter.Equals("tooltip"))
                            return CRSSNotifier.RSS_BALANCE[bal + 2];
                        return new SolidColorBrush(Colors.Red);

                    default:
                        if (parameter != null && parameter.Equals("tooltip"))
                            return "";
                        return new SolidColorBrush(Colors.Transparent);

                }
            }
            return new SolidColorBrush(Colors.Transparent);
        }
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }


    /// <summary>
    /// Converter that shows an RSSI value only when it is above the given benchmark value.
    /// </summary>
    public class RSSIValueConverter : IMultiValueConverter
    {
        public object Convert(object[] value, Type targetType = null, object parameter = null, System.Globalization.CultureInfo culture = null)
        {            
            // Values that are not double, string or int, or a missing benchmark, are shown as
            // their own text without any comparison. The null test after the type test is only
            // reached for the benchmark.
            if (!(value[0] is double || value[0] is string || value[0] is int ) || value[0] == null || value[1]==null)
            {
                return value[0] != null ? value[0].ToString() : string.Empty;
            }

            double rssi = 0;
            double benchmark = 0;

            // A string that does not parse leaves the value at 0, so an unparseable RSSI is
            // compared as 0.
            double.TryParse(value[0].ToString(), out rssi);
            double.TryParse(value[1].ToString(), out benchmark);

            // Shown only when strictly above the benchmark. For example, -60 against -70 gives
            // "-60", and -70 against -70 gives an empty string. The number is reformatted, so
            // "-60.0" is shown as "-60".
            return (rssi <= benchmark) ? string.Empty : rssi.ToString();            
        }

        public object[] ConvertBack(object value, Type[] targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }


    /// <summary>
    /// Converter class for the device connection type (Local, Remote, Network) in the status bar.
    /// </summary>
    public class StatusBarConnectionTypeConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            //setup 
            GlobalConsts.eConnectionTypes ctype = (GlobalConsts.eConnectionTypes)values[0];
            bool viaRnms = (bool)values[1];
            string rnms = (string)values[2];

            //first convert connection type
            string type = string.Empty;
            switch (ctype)
            {
                case GlobalConsts.eConnectionTypes.NetworkConnection:
                    type = GlobalResource.genMsg_NETWORK_PREFERENCES;
                    break;
                case GlobalConsts.eConnectionTypes.RemoteConnection:
                    type = GlobalResource.genMsg_REMOTE_PREFERENCES;
                    break;
                case GlobalConsts.eConnectionTypes.LocalConnection:
                    type = GlobalResource.genMsg_LOCAL_PREFERENCES;
                    break;
            }

            if (!viaRnms)
            {
                return type;
            }
            else
            {
                // Gives "<type> <via text> <rnms>". An unlisted connection type leaves the type
                // part empty.
                return string.Format("{0} {1} {2}", type, GlobalResource.frmMDIMsg_ViaRNMS, rnms);
            }
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    /// <summary>
    /// Converter class for converting the trap severity Enum value to its associated colour.
    /// </summary>
    [ValueConversion(typeof(GlobalConsts.eTrapType), typeof(Color))]
    public class SeverityConvertor : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Non-severity input, including null, is drawn in black.
            if (value == null || !(value is GlobalConsts.eTrapType))
            {
                return Colors.Black;
            }

            GlobalConsts.eTrapType severity = (GlobalConsts.eTrapType)value;

            var settings = Caliburn.Micro.IoC.Get<WmuxDALIntefaces.IRuntimeSettings>();
            if (settings != null)
                return settings.TrapSeverityColors.Any(trap => trap.Severity == severity) ? 
                        settings.TrapSeverityColors.First(trap => trap.Severity == severity).ForeColor : Colors.Black;

            //Convert for severity - if global settings class is null, use default severity colors
            if (severity == GlobalConsts.eTrapType.Cleared)
            {
                return Colors.Blue;
            }
            else if (severity == GlobalConsts.eTrapType.Info)
            {
                return Colors.Black;
            }
            else if (severity == GlobalConsts.eTrapType.Indeterminate)
            {
                return Colors.Green;
            }
            else if (severity == GlobalConsts.eTrapType.Critical)
            {
                return Colors.Red;
            }
            else if (severity == GlobalConsts.eTrapType.Major)
            {
                return Colors.Maroon;
            }
            else if (severity == GlobalConsts.eTrapType.Minor)
            {
                return Colors.Magenta;
            }
            else return Colors.Black;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }

    }

    /// <summary>
    /// Converter class for the state tooltip on the status bar.
    /// </summary>
    public class StateTooltipConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string result = string.Empty;
            string radio1 = string.Empty;
            string radio2 = string.Empty;
            string swConfirm = "Active - SW version mismatch";
            bool addSW = false;

            //check input arguments...
            if (value == null || parameter == null)
            {
                return null;
            }
            string param = parameter as string;
            if (param == null)
                return null;

            //first get visibility param...
            if (param.Equals("Visibility"))
            {
                // Compares the raw integer values, so every mode numbered at or above
                // DU_SW_Upgrade_Available shows the tooltip. Reordering or renumbering
                // CpeWorkingModes changes which modes are visible.
                return ((int)value >= (int)WmuxDALIntefaces.CpeWorkingModes.DU_SW_Upgrade_Available) ? Visibility.Visible : Visibility.Collapsed;
            }
            //get enum value...
            WmuxDALIntefaces.CpeWorkingModes mode = (WmuxDALIntefaces.CpeWorkingModes)value;

            //check parameter...
            if (param.Equals("Cpe"))
            {
                radio1 ="HBS";
                radio2 ="HSU";
                addSW = true;
            }
            if (param.Equals("CpeGrid"))
            {
                swConfirm = "";
                radio1 ="HBS";
                radio2 ="HSU";
            }
            // The link views swap the names relative to "Cpe", so DU_ modes name HBS and AU_ modes
            // name HSU here. An unmatched parameter leaves both names empty, and the text then
            // starts with a space.
            if (param.Equals("LinkState"))
            {
                radio2 ="HBS";
                radio1 ="HSU";
            }
            if (param.Equals("LinkStateDirect"))
            {
                radio2 ="HBS";
                radio1 ="HSU";
                addSW = true;
            }
            if (param.Equals("LinkStatePtP"))
            {
                radio1 = GlobalResource.PtPHsuName;
                radio2 = GlobalResource.PtPHbsName;
                addSW = true;
            }

            //convert...
            switch (mode)
            {
                case WmuxDALIntefaces.CpeWorkingModes.DU_SW_Upgrade_Available:
                    result = radio2 + " SW Upgrade available";
                    break;
                case WmuxDALIntefaces.CpeWorkingModes.AU_SW_Upgrade_Available:
                    result = radio1 + " SW Upgrade available";
                    break;
                case WmuxDALIntefaces.CpeWorkingModes.DU_SW_Upgrade_Recommended:
                    result = radio2 + " SW Upgrade recommended";
                    break;
                case WmuxDALIntefaces.CpeWorkingModes.AU_SW_Upgrade_Recommended:
                    result = radio1 + " SW Upgrade recommended";
                    break;
                case WmuxDALIntefaces.CpeWorkingModes.DU_SW_Upgrade_Required_and_Freq_Mismatch:
                case WmuxDALIntefaces.CpeWorkingModes.DU_Freq_Mismatch:
                    result = radio2 + " SW upgrade required/Freq band mismatch";
                    break;
                case WmuxDALIntefaces.CpeWorkingModes.AU_SW_Upgrade_Required_and_Freq_Mismatch:
                case WmuxDALIntefaces.CpeWorkingModes.AU_Freq_Mismatch:
                    result = radio1 + " SW upgrade required/Freq band mismatch";
                    break;
                default:
                    result = string.Empty;
                    break;
            }

            if (param.Equals("CpeDirectHSU"))
            {
                // Parity selects which side the result belongs to: "CpeDirectHSU" shows the text
                // only for even mode values, and "CpeDirectHBS" only for odd ones. The colour
                // variants below use the same split. A negative odd value gives -1 here, so both
                // sides report "Normal".
                if ((int)mode % 2 != 0)
                    return "Normal";
                else return result;
            }
            if (param.Equals("CpeDirectHBS"))
            {
                if ((int)mode % 2 != 1)
                    return "Normal";
                else return result;
            }
            if (param.Equals("CpeDirectHSUColor"))
            {
                if ((int)mode % 2 != 0)
                    return new SolidColorBrush(Colors.Green);
                else return new SolidColorBrush(Colors.Brown);
            }
            if (param.Equals("CpeDirectHBSColor"))
            {
                if ((int)mode % 2 != 1)
                    return new SolidColorBrush(Colors.Green);
                else return new SolidColorBrush(Colors.Brown);
            }


            // Produces text such as "Active - SW version mismatch (HBS SW Upgrade available)" for
            // "Cpe". "CpeGrid" clears swConfirm but never sets addSW, so that prefix is not used
            // for it.
            if (addSW)
                return string.Format("{0} ({1})", swConfirm, result);

            return result;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }
    }

    /// <summary>
    /// Coverter class for string to Visibility converter.
    /// Converts a string datatype value to <see cref="Visibility"/> based on its content.
    /// If input value is null, empty or white space, then returns <see cref="Visibility.Collapsed"/>, else returns <see cref="Visibility.Visible"/>.
    /// Converter is used for shadow text box.
    /// </summary>
    public class StringToVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value == null)
            {
                return Visibility.Collapsed;
            }
            // Whitespace-only text counts as empty, so the shadow text stays visible until real
            // characters are typed.
            if (string.IsNullOrWhiteSpace(value.ToString()))
            {
                return Visibility.Collapsed;
            }
            return Visibility.Visible;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }

    /// <summary>
    /// Converter class for converting the Link Delay Sensitivy to its display value.
    /// </summary>
    public class DelaySensitivityConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value == null)
            {
                // A null value is logged and shown as empty text, while an unrecognised value is
                // not logged.
                ErrorLogger.addToLog("Throughput Mode converter recievied null value or parameter.", string.Empty, LogLevel.LOG_LEVEL_ERROR);
                return string.Empty;
            }
            var result = string.Empty;
            switch ((GlobalConsts.DelaySensitivities) value)
            {
                case GlobalConsts.DelaySensitivities.DelaySensitive:
                    result = GlobalResource.DelaySensitivity_DelaySensitive;
                    break;

                case GlobalConsts.DelaySensitivities.ThroughputOptimized:
                    result = GlobalResource.DelaySensitivity_ThroughputOptimized;
                    break;
                default:
                    // Unrecognised values are displayed as delay sensitive, and ConvertBack
                    // returns the same value for unmatched text.
                    result = GlobalResource.DelaySensitivity_DelaySensitive; // A default value when the control's value has not been set.
                    break;
            }

            return result;
        }
        /// <summary>
        /// Converts the string back to the matching <see cref="WmuxCommonCS.GlobalConsts.DelaySensitivities">GlobalConsts.DelaySensitivities</see>  value.
        /// </summary>
        /// <param name="value">The string to convert.</param>
        /// <param name="targetType"> type of the returned value</param>
        /// <param name="parameter">Not used</param>
        /// <param name="culture">Not used</param>
        /// <returns>The  respective WmuxCommonCS.GlobalConsts.DelaySensitivities value.
        /// If the string value doesn't match the options in the  <see cref="WmuxCommonCS.GlobalConsts.DelaySensitivities">GlobalConsts.DelaySensitivities</see>  enum then the <see cref="WmuxCommonCS.GlobalConsts.DelaySensitivities.DelaySensitive">WmuxCommonCS.GlobalConsts.DelaySensitivities.DelaySensitive</see>
        ///  is returned as the default, and an error logged.
        /// </returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var textValue = value as string;
            // Compared with the same resource strings that Convert returns, so changing a resource
            // text keeps both directions consistent.
            if (textValue != null && textValue.Equals(GlobalResource.DelaySensitivity_DelaySensitive))
                return GlobalConsts.DelaySensitivities.DelaySensitive;
            if (textValue != null && textValue.Equals(GlobalResource.DelaySensitivity_ThroughputOptimized))
                return GlobalConsts.DelaySensitivities.ThroughputOptimized;
            
            ErrorLogger.addToLog("Throughput Mode converter, problem converting back the value. Value option not found. " +
                String.Format("Returning {0} delay sensitivity as default.", GlobalResource.DelaySensitivity_DelaySensitive),
                string.Empty, LogLevel.LOG_LEVEL_ERROR);
            return GlobalConsts.DelaySensitivities.DelaySensitive;
        }

        #endregion
    }


    /// <summary>
    /// Converts a value to another value or set of values, based on configurable thresholds.
    /// Used in several forms to convert threshold from bps to kbps, and BBER 10^-7 to 10^-6.
    /// </summary>
    public class ThresholdsConverter : IValueConverter
    {
        /// <summary>
        /// Converts threshold value to configurable threshold ranges.
        /// </summary>
        /// <param name="value">Input value, will be converted according to parameter.</param>
        /// <param name="targetType"></param>
        /// <param name="parameter">"CapacityThresh", "TrafficThresh", or "BBERThresh" must be used.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            value = value ?? String.Empty;
            double inputValue;

            // Parsing uses the current thread culture, not the culture argument. A non-numeric
            // value is returned as is, with null turned into an empty string.
            if (parameter != null
                && parameter is string
                && double.TryParse(value.ToString(), out inputValue))
            {
                string converter = parameter.ToString();
                int conversionFactor = 1;
                switch (converter)
                {
                    case "CapacityThresh":
                    case "TrafficThresh":
                        conversionFactor = 1000;
                        break;
                    case "BBERThresh":
                        conversionFactor = 10;
                        break;
                    default:
                        break;
                }
                // Convert divides and ConvertBack multiplies by the same factor, so the two stay
                // inverse. For example, a CapacityThresh of 25000 shows as 25 and converts back to
                // 25000, and a BBERThresh of 15 shows as 1.5. An unknown parameter uses factor 1.
                // The result is always a double.
                return inputValue / conversionFactor;
            }

            return value;
        }

        /// <summary>
        /// Converts values back to original value, that was used for calculations.
        /// </summary>
        /// <param name="value">Output value, will be converted to original value, according to parameter.</param>
        /// <param name="targetType"></param>
        /// <param name="parameter">"CapacityThresh", "TrafficThresh", or "BBERThresh" must be used.</param>
        /// <param name="culture"></param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            value = value ?? String.Empty;
            double inputValue;
            // Unlike Convert, a non-string parameter is accepted here through ToString.
            if (parameter != null && double.TryParse(value.ToString(), out inputValue))
            {
                int conversionFactor = 1;
                switch (parameter.ToString())
                {
                    case "CapacityThresh":
                    case "TrafficThresh":
                        conversionFactor = 1000;
                        break;
                    case "BBERThresh":
                        conversionFactor = 10;
                        break;
                    default:
                        break;
                }
                return inputValue * conversionFactor;
            }
            return value;
        }
    }

}
