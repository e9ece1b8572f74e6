/*
 * Offers the balanced and unbalanced line interface options, pairing each enum mode with its
 * localized label for list controls that bind by property name.
 */
using WmuxCommonCS;

namespace BraveRo
{
    public struct SLineInterface
    {
        public const string DisplayMember = "DisplayValue";
        public const string ValueMember = "Mode";

        private static SLineInterface[] m_modeArr;

        public static SLineInterface[] LineInterfaceList
        {
            get
            {
                // A new array is created on every access; the static field only keeps the latest
                // one, which Clear drops.
                m_modeArr = new SLineInterface[2];
                m_modeArr[0] = new SLineInterface()
                {
                    Mode = BLConsts.eLineInterface.Balanced,
                    DisplayValue = GlobalResource.TdmLineBalanced
                };
                m_modeArr[1] = new SLineInterface()
                {
                    Mode = BLConsts.eLineInterface.Unbalanced,
                    DisplayValue = GlobalResource.TdmLineUnbalanced
                };
                return m_modeArr;
            }
        }


        public static void Clear()
        {
            m_modeArr = null;
        }

        /// <summary>
        /// With private setters, only the initializers in LineInterfaceList assign these values.
        /// </summary>
        public BLConsts.eLineInterface Mode { get; private set; }
        public string DisplayValue { get; private set; }
    }
}
