/*
 * A Support whose feature set is created as a SupportedFeatures2K.
 */
using WmuxDALIntefaces;
using WmuxDALCommon;

namespace WmuxDALImpl
{
    public class Support2K : Support, ISupport2K
    {
        public Support2K()
        {
            _supportedFeatures = new SupportedFeatures2K();
        }
    }
}
