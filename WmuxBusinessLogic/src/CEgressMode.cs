/*
 * Pairs a VLAN egress mode with its display text from GlobalResource. Setting DataValue, whether
 * directly, through the constructor or through DataValueInt, stores the mode and picks the
 * matching text. DataValueInt converts between the enum and a zero-based index.
 */
using WmuxMVCInterfaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CEgressMode : IEgressMode
    {
        private eVLANEgressModes m_dataValue;
        private string m_displayValue = string.Empty;

        public CEgressMode(eVLANEgressModes p_egressMode)
        {
            DataValue = p_egressMode;
        }
        #region IEgressMode Members

        public eVLANEgressModes DataValue
        {
            get { return m_dataValue; }
            set
            {
                m_dataValue = value;
                // A value without a case leaves m_displayValue as it was. An unmatched value given
                // to the constructor keeps string.Empty; after a matched value, the old text stays
                // while DataValue changes.
                switch (value)
                {
                    case eVLANEgressModes.emTransparent:
                        m_displayValue = GlobalResource.VLANTransparent;
                        break;
                    case eVLANEgressModes.emUntagAll:
                        m_displayValue = GlobalResource.VLANUnTagAllEgress;
                        break;
                    case eVLANEgressModes.emUntagSelected:
                        m_displayValue = GlobalResource.VLANUnTagSelectedVIDs;
                        break;
                    case eVLANEgressModes.emTaggingSelected:
                        m_displayValue = GlobalResource.VLANProviderTagging;
                        break;
                    case eVLANEgressModes.emTaggingWithoutFiltering:
                        m_displayValue = GlobalResource.VLANProviderTaggingWithoutFilter;
                        break;
                    case eVLANEgressModes.emUntagFiltered:
                        m_displayValue = GlobalResource.VLANUnTagFilteredVIDs;
                        break;
                    default:
                        break;
                }
            }
        }

        public string DisplayValue
        {
            get { return m_displayValue; }
        }
        //returns 0..max-1
        public int DataValueInt
        {
            // Index n stands for enum value n + 1: setting 0 stores value 1, and reading gives 0
            // back. There is no range check, so setting -1 stores 0.
            get { return (int)m_dataValue - 1; }
            set { DataValue = (eVLANEgressModes)(value + 1); }
        }

        #endregion
    }
}
