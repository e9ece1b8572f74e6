// Missing piece of the project, written from its caller (Link.Init, the 1000-series branch) and
// its siblings: the link manager of a 1000-series unit. The unit answers the same MIB family as
// the 2000 series, so the attribute tables, query stages and updates of CODULinkManager2000 serve
// it; what differs is its release table (CSupportedFeatures1000) and its channel-bandwidth items.
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic
{
    public class CODULinkManager1000 : CODULinkManager2000
    {
        public CODULinkManager1000(ICommunicationAdapter p_BLNetwork, CProductID p_localProductIDRef, CProductID p_remoteProductIDRef)
            : base(p_BLNetwork, p_localProductIDRef, p_remoteProductIDRef)
        {
        }

        // The 1000 series has no TDM parameters, trunk backup states or capacity direction in
        // this model: the site reflection reads them as none and undefined (the 2000 base throws).
        internal override BLConsts.STdmParameters1000 TdmParamsData { get { return new BLConsts.STdmParameters1000(); } }
        internal override int get_CapacityDirection(bool p_isLocal) { return (int)BLConsts.eCapacityDirection.eUndefined; }
        internal override System.Collections.Generic.Dictionary<int, CTDMBackupState> TDMBackupStates { get { return new System.Collections.Generic.Dictionary<int, CTDMBackupState>(); } }

        /// <summary>
        /// Nor has it port connections (CProductID1000.PortConnectionsSupported; their attribute is not in
        /// its release table, so nothing would be read): a request for them is answered at once, with none.
        /// </summary>
        public override void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType, object p_data, GlobalConsts.eCommunityType p_communityType)
        {
            if (p_BLInterruptType == GlobalConsts.eBLInterruptTypes.eRetrievePortConnection)
            {
                RaiseQueryStageUpdated(GlobalConsts.eQueryStages.PortConfig, IsLocal(p_communityType) ? GlobalConsts.eCommunityType.Local : GlobalConsts.eCommunityType.Remote);
                return;
            }
            base.RaiseBLInterrupt(p_BLInterruptType, p_data, p_communityType);
        }

        /// <summary>The side's release mask comes from the 1000-series release table.</summary>
        protected override bool UpdateSupportedFeaturesObj(GlobalConsts.eCommunityType p_communityType)
        {
            if (IsLocal(p_communityType))
            {
                m_localSupportedFeaturesObj = m_localSupportedFeaturesObj ?? new CSupportedFeatures1000();
            }
            else
            {
                m_remoteSupportedFeaturesObj = m_remoteSupportedFeaturesObj ?? new CSupportedFeatures1000();
            }
            return base.UpdateSupportedFeaturesObj(p_communityType);
        }

        protected override CCBWItemWrapper CreateCbwObject(int p_value, GlobalConsts.eCBWACSStates p_state, int p_cbwIndex, GlobalConsts.eCommunityType p_communityType)
        {
            return new CCBWItemWrapper1000(p_value, p_state, p_cbwIndex);
        }
    }
}
