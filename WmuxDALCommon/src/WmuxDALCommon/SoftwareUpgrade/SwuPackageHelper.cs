/*
 * Turns a capability string into a map from each SwFeature to its feature logic. Characters are
 * consumed one per distinct enum value, in the order Enum.GetValues returns them, skipping
 * Minimal.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuPackageHelper
    {
        public SwuPackageHelper()
        {
            SwCapabilitiesFeatures = new Dictionary<SwFeature, ISwFeatureLogic>();
        }
        public Dictionary<SwFeature, ISwFeatureLogic> SwCapabilitiesFeatures { set; get; }
        public bool UpdateSupportedFeatures(string swString)
        {
            try
            {
                if (swString.IsNullOrEmpty())
                {
                    return false;
                }
                // The previous map is cleared only after the null-or-empty check, so empty input
                // returns false and leaves the old map intact.
                SwCapabilitiesFeatures.Clear();
                char[] array = swString.ToCharArray();
                int arrayIndex = 0;
                // Minimal is always mapped to '1' and uses no character. With features Minimal, A,
                // B and C and input "10", the result is A '1', B '0' and C 'Z'.
                SwCapabilitiesFeatures.Add(SwFeature.Minimal, new SwFeatureLogic('1'));
                // skip SwFeature.Minimal because always supported
                foreach (SwFeature val in Enum.GetValues(typeof(SwFeature)).Cast<SwFeature>().Distinct()) // one character a value; other spellings share it
                {
                    if (val != SwFeature.Minimal)
                    {
                        if (arrayIndex >= array.Length)
                        {
                            // Features beyond the end of the string get 'Z'.
                            SwCapabilitiesFeatures.Add(val, new SwFeatureLogic('Z'));
                        }
                        else
                        {
                            SwCapabilitiesFeatures.Add(val, new SwFeatureLogic(array[arrayIndex]));
                        }
                        arrayIndex++;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // On an exception the error is logged and false is returned, and the map may be
                // left partly filled.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
    }
}
