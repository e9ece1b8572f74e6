/*
 * Supplies the line impedance choices as value pairs of an enum mode and localized display text,
 * for controls bound through the DisplayMember and ValueMember property names.
 */
using WmuxCommonCS;

namespace BraveRo
{
    public struct SLineImpedance
    {
        /// <summary>
        /// These strings must match the property names below, so renaming either property silently
        /// breaks binding.
        /// </summary>
        public const string DisplayMember = "DisplayValue";
        public const string ValueMember = "Mode";

        private static SLineImpedance[] _modeArr;

        public static SLineImpedance[] LineImpedanceList
        {
            get
            {
                // Each read rebuilds the array, so the text follows the current resource culture.
                _modeArr = new SLineImpedance[2];
                _modeArr[0] = new SLineImpedance()
                {
                    Mode = BLConsts.eLineImpedance.Standart,
                    DisplayValue = GlobalResource.TdmLineImpedanceStandart
                };
                _modeArr[1] = new SLineImpedance()
                {
                    Mode = BLConsts.eLineImpedance.NonStandart110,
                    DisplayValue = GlobalResource.TdmLineImpedanceNonStandart110
                };
                return _modeArr;
            }
        }

        public static void Clear()
        {
            _modeArr = null;
        }

        public BLConsts.eLineImpedance Mode { get; private set; }
        public string DisplayValue { get; private set; }
    }
}
