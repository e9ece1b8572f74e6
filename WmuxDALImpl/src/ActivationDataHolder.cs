/*
 * Holds the activation details of a license and derives the license type from the key. Setting Key
 * re-derives KeyType from the key's first character, so KeyType matches the latest Key unless
 * KeyType is later assigned directly through its own public setter.
 */
using System;
using System.Linq;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class ActivationDataHolder : IActivationData
    {
        string _key;

        public string Name { get; set; }
        public string Serial { get; set; }
        public string Key 
        {
            get
            {
                return _key;
            } 
            set
            {
                _key = value;
                UpdateLicenseType();
            }
        }
        public LicenseTypes KeyType { get; set; }

        public string Status { get; set; }

        public bool IsActivated{ get; set; }
        /// <summary>
        /// True only for the Temporary, Lifetime and LifeTimeWith2WeeksEvalPeriod key types, and
        /// false for every other value, including Invalid.
        /// </summary>
        public bool IsResyncCondition 
        { 
            get 
            {
                return KeyType == LicenseTypes.Temporary || KeyType == LicenseTypes.Lifetime || KeyType == LicenseTypes.LifeTimeWith2WeeksEvalPeriod;
            } 
        }

        internal void UpdateLicenseType()
        {
            // Invalid is set first, so any key that fails a check below ends up Invalid rather
            // than keeping the previous type.
            KeyType = LicenseTypes.Invalid;

            int licTypeIndex;

            // The first character must be a digit smaller than the number of LicenseTypes names.
            // For example, key "2ABC" gives index 2 and is cast to LicenseTypes. A null or empty
            // key, a non-digit first character, or a digit at or above the name count leaves
            // Invalid.
            if (!string.IsNullOrEmpty(Key) &&
                Int32.TryParse(Key[0].ToString(), out licTypeIndex) &&
                licTypeIndex < Enum.GetNames(typeof(LicenseTypes)).Count())
            {
                KeyType = (LicenseTypes)licTypeIndex;
            }
        }
    }
}
