/*
 * Extends the VLAN tagging model for devices with VLAN filtering. Before the base write runs, it
 * stages the filtered VID list of each of LAN1, LAN2 and SFP that has changed and whose egress
 * mode is Filtering, and it widens IsDirtyData to match.
 */
using System.ComponentModel;
using WmuxMVCInterfaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CVLANTaggingModelWithFiltering : CVLANTaggingModel
    {
        public CVLANTaggingModelWithFiltering(ISynchronizeInvoke p_synchObject, GlobalConsts.eCommunityType p_community)
            : base(p_synchObject, p_community)
        {
        }

        

        public override void SetDataRequested()
        {
            // Filtered VIDs are staged first, then base.SetDataRequested stages the rest and picks
            // the response. Because the base calls the virtual IsDirtyData, which resolves to the
            // override below, a change limited to filtered VIDs still reaches setObjData instead
            // of NotChanged.
            if (m_siteReflector.VLANTaggingObj.IsLAN1FilteredVIDsDirty && m_siteReflector.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Filtering)
            {
                m_siteReflector.SetVLAN_LAN1_FilteredVIDs();
            }

            if (m_siteReflector.VLANTaggingObj.IsLAN2FilteredVIDsDirty && m_siteReflector.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Filtering)
            {
                m_siteReflector.SetVLAN_LAN2_FilteredVIDs();
            }

            if (m_siteReflector.VLANTaggingObj.IsSFPFilteredVIDsDirty && m_siteReflector.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Filtering)
            {
                m_siteReflector.SetVLAN_SFP_FilteredVIDs();
            }

            base.SetDataRequested();
        }
        public override bool IsDirtyData
        {
            get
            {
                // Repeats the base's link manager test; the extra conditions mirror those staged
                // in SetDataRequested above.
                if (Link.LinkManager == null) return false;

                if (base.IsDirtyData ||
                    (m_siteReflector.VLANTaggingObj.IsLAN1FilteredVIDsDirty && m_siteReflector.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Filtering) ||
                    (m_siteReflector.VLANTaggingObj.IsLAN2FilteredVIDsDirty && m_siteReflector.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Filtering) ||
                    (m_siteReflector.VLANTaggingObj.IsSFPFilteredVIDsDirty  && m_siteReflector.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Filtering))
                {
                    return true;
                }

                return false;

            }
        }
    }
}
