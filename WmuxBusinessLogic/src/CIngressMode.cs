/*
 * Pairs a VLAN ingress mode with its GlobalResource display text in the same way as CEgressMode.
 * Only imTransparent and imTagAll have text.
 */
using WmuxMVCInterfaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CIngressMode : IIngressMode
    {
        private eVLANIngressModes m_dataValue;
        private string m_displayValue=string.Empty;

        public CIngressMode(eVLANIngressModes p_ingressMode)
        {
            DataValue = p_ingressMode;
        }
        #region IIngressMode Members

        public eVLANIngressModes DataValue
        {
            get {return m_dataValue;}
            set {
                m_dataValue = value;
                // Any other value keeps the previous text, which is string.Empty if no text was
                // ever set.
                switch (value)
                {
                    case eVLANIngressModes.imTransparent:
                        m_displayValue = GlobalResource.VLANTransparent;
                        break;
                    case eVLANIngressModes.imTagAll:
                        m_displayValue = GlobalResource.VLANTagIngress;
                        break;                    
                    default:
                        break;
                }
            }
        }

        public string DisplayValue
        {
            get {return m_displayValue;}
        }
        //returns 0..max-1
        public int DataValueInt
        {
            // Index n maps to enum value n + 1, so setting 0 stores value 1 and reading it back
            // gives 0. Negative or oversized indexes are not rejected.
            get { return (int)m_dataValue - 1; }
            set { DataValue = (eVLANIngressModes)(value + 1); }
        }

        #endregion
    }
}
