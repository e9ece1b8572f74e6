/*
 * Holds one license activation record: its name, serial, key, key type, status text and activated
 * flag, all settable except the read-only IsResyncCondition.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IActivationData
    {
        #region Properties

        string Name { get; set; }

        string Serial { get; set; }

        string Key { get; set; }

        LicenseTypes KeyType { get; set; }

        string Status { get; set; }

        bool IsActivated { get; set; }

        bool IsResyncCondition { get; }

        #endregion Properties
    }
}
