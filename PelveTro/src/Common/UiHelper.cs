using System.Collections.Generic;
using System.Globalization;
using BraveRo;
using WmuxDALIntefaces;

namespace PelveTro
{
    /// <summary>
    /// The text checks of the WPF dialogs. They are the manager's UIMethods rules (025), which this
    /// class forwards to; the site-name symbol check and the two device helpers are 016's own.
    /// The 016 callers pass the message by ref (as 022's UiHelper), TxtBoxValidation by out.
    /// The string checks can also be called as extensions (siteName.TxtBoxValidation(out err)).
    /// </summary>
    public static class UiHelper
    {
        public static bool TxtBoxValidation(this string txtBoxValue, out string errMessage)
        {
            return UIMethods.TxtBoxValidation(txtBoxValue, out errMessage);
        }

        public static bool UnicodeCharsValidation(string unicodeString, ref string errMessage)
        {
            return UIMethods.UnicodeCharsValidation(unicodeString, out errMessage);
        }

        public static bool InputSectorIdValidation(string txtBoxValue, int minLength, bool unicodeValidationRequired, ref string errMessage)
        {
            return UIMethods.InputSectorIdValidation(txtBoxValue, minLength, unicodeValidationRequired, out errMessage);
        }

        public static bool InputNetworkIdValidation(string txtBoxValue, int minLength, bool unicodeValidationRequired, ref string errMessage)
        {
            return UIMethods.InputNetworkIdValidation(txtBoxValue, minLength, unicodeValidationRequired, out errMessage);
        }

        public static bool SiteNameValidation(string siteName, List<string> cpeNamesList, ref string errMessage)
        {
            return UIMethods.SiteNameValidation(siteName, cpeNamesList, out errMessage);
        }

        public static bool DefaultNameAvoidValidation(string textValue, string defaultVal, ref string errMessage)
        {
            return UIMethods.DefaultNameAvoidValidation(textValue, defaultVal, out errMessage);
        }

        public static List<CultureInfo> GetSupportedCulturesList(CultureTypes types)
        {
            return UIMethods.GetSupportedCulturesList(types);
        }

        /// <summary>
        /// False (with a message) when the text holds one of the restricted symbols; null means the
        /// site-name set (DevicesConsts.ForbiddenSymbolsForSiteName). The message is kept when valid.
        /// </summary>
        public static bool TxtBoxRestrictedSymbolsValidation(this string txtBoxValue, ref string errMessage, char[] restrictedSymbols = null)
        {
            var symbols = restrictedSymbols ?? DevicesConsts.ForbiddenSymbolsForSiteName;
            if (txtBoxValue != null && txtBoxValue.IndexOfAny(symbols) >= 0)
            {
                errMessage = "The field cannot contain the characters " + string.Join(" ", symbols);
                return false;
            }
            return true;
        }

        /// <summary>Parameter of the deregistration command: 1 keeps the HSU's id for its next registration, 0 frees it.</summary>
        public static int GetDeregisterCommandParam(IBts bts, ICpe cpe, bool preserveId)
        {
            return preserveId && bts != null && cpe != null ? 1 : 0;
        }

        /// <summary>The forgotten-password flow answers with the unit's MAC: it needs a reachable unit whose MAC is known.</summary>
        public static bool CanRestoreForgottenPasswordForDevice(IDevice device)
        {
            return device != null && device.IsAccessible && device.Product != null && !string.IsNullOrEmpty(device.Product.MacAddress);
        }
    }
}
