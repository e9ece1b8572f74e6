/*
 * Wraps a remote CPE for a replacement list and exposes its name, serial number, IP address and an
 * antenna tooltip, all read from the wrapped object on each access.
 */
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    public class ReplacementItem
    {
        private ICpeRemote m_cpe;

        public ICpeRemote Cpe
        {
            get { return m_cpe; }
        }

        public string Name
        {
            get { return m_cpe.Name; }
        }

        public string SerialNumber
        {
            get { return m_cpe.Product.SerialNumber; }
        }

        public string IpAddress
        {
            get { return m_cpe.IpParams.IPAddress; }
        }

        /// <summary>
        /// Only the INT224_03_18 antenna type gets the definition text; every other type gets an
        /// empty tooltip.
        /// </summary>
        public string AntennaTooltip
        {
            get
            {
                return m_cpe.Antenna.AntennaType == GlobalConsts.eAntennaType.INT224_03_18 ?
                    GlobalResource.replacementAntennaTypeDefinition : "";
            }
        }

        public ReplacementItem(ICpeRemote cpe)
        {
            m_cpe = cpe;
        }
    }
}
