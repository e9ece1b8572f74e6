using WmuxCommonCS;

namespace VelmeVan.Common
{
    /// <summary>
    /// Text checks of the touch pages (the same rules as the manager's UIMethods, with the message
    /// passed by ref): a field may not be empty, and a sector ID needs a minimum length and, where
    /// asked, no Unicode characters.
    /// </summary>
    internal static class UiHelper
    {
        public static bool TxtBoxValidation(string txtBoxValue, ref string errMessage)
        {
            errMessage = string.Empty;
            if (string.IsNullOrEmpty(txtBoxValue))
            {
                errMessage = "This field cannot be empty";
                return false;
            }
            return true;
        }

        public static bool InputSectorIdValidation(string txtBoxValue, int minLength, bool unicodeValidationRequired, ref string errMessage)
        {
            if (!TxtBoxValidation(txtBoxValue, ref errMessage))
            {
                return false;
            }
            if (unicodeValidationRequired && GlobalMethods.IsThisUnicode(txtBoxValue))
            {
                errMessage = GlobalResource.unicodeMsgTitle;
                return false;
            }
            if (txtBoxValue.Length < minLength)
            {
                errMessage = "Sector ID should be more than " + minLength + " characters.";
                return false;
            }
            return true;
        }
    }
}
