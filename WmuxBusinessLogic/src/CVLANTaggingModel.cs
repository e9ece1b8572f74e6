/*
 * Model side of VLAN tagging for one site, local or remote, chosen by community at construction. A
 * read goes out through Link.LinkManager as a GetAdjustedParams interrupt and comes back later
 * through the site reflector's DataUpdated or FailedGetData event. That event hands the
 * reflector's VLANTaggingObj, or null on failure, to the controller. A write stages each changed
 * group on the reflector, then calls setObjData and reports NotChanged, SetRequested or Error to
 * the controller. SetController must be called before any response arrives, and Dispose detaches
 * the event handlers.
 */
using System;
using System.ComponentModel;
using WmuxMVCInterfaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CVLANTaggingModel : IVLANTaggingModel, IDisposable
    {
        /// <summary>
        /// Receives every response; it is set through SetController, not the constructor.
        /// </summary>
        protected IVLANTaggingModelAdapter m_controller;
        protected ISynchronizeInvoke m_synchObject;

        protected GlobalConsts.eCommunityType m_community;
        /// <summary>
        /// Reflector for the site picked by m_community; every data read and staged write in this
        /// class goes through it.
        /// </summary>
        protected CODUReflectionObj m_siteReflector;       

        public CVLANTaggingModel(ISynchronizeInvoke p_synchObject, GlobalConsts.eCommunityType p_community)
        {
            m_synchObject = p_synchObject;
            m_community = p_community;

            // Any community other than Local uses the remote site's reflector.
            if (m_community == GlobalConsts.eCommunityType.Local)
                m_siteReflector = Link.LocalSiteReflector;
            else
                m_siteReflector = Link.RemoteSiteReflector;

            AddEvents();
        }

        #region Events
        private void AddEvents()
        {
            try
            {
                // Handlers are attached only when a link manager exists, and RemoveEvents applies
                // the same test. Exceptions are logged rather than thrown, so construction still
                // completes.
                if (Link.LinkManager != null)
                {
                    m_siteReflector.DataUpdated += SiteReflector_DataUpdated;
                    m_siteReflector.FailedGetData += SiteReflector_FailedGetData;
                }
            }
            catch (Exception Ex)
            {
                ErrorLogger.addToLog(Ex.StackTrace, Ex.Message);
            }
        }


        private void RemoveEvents()
        {
            try
            {
                if (Link.LinkManager != null) 
                {
                    m_siteReflector.DataUpdated -= SiteReflector_DataUpdated;
                    m_siteReflector.FailedGetData -= SiteReflector_FailedGetData;
                }
            }
            catch (Exception Ex)
            {
                ErrorLogger.addToLog(Ex.StackTrace, Ex.Message);
            }  
        }

        private void SiteReflector_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
        {
            // Only failures of the VLANAdjustedParams stage are answered, with null so the
            // controller can tell a failure from data; other stages are ignored.
            switch (p_queryStage)
            {
                case GlobalConsts.eQueryStages.VLANAdjustedParams:
                    m_controller.ResponseGetData(null);
                    break;
            }
        }

        private void SiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            switch (p_queryStage)
            {
                case GlobalConsts.eQueryStages.VLANAdjustedParams:
                    // Hands the controller the reflector's current VLANTaggingObj once the
                    // VLANAdjustedParams stage has updated.
                    if (m_siteReflector != null)
                        m_controller.ResponseGetData(m_siteReflector.VLANTaggingObj);
                    break;
            }
        }
        #endregion

        #region IVLANTaggingModel Members

        public void SetController(IVLANTaggingModelAdapter p_controller)
        {
            m_controller = p_controller;
        }

        public void GetDataRequested()
        {
             if (Link.LinkManager != null) 
             {
                 // Only raises the request; the answer arrives later through
                 // SiteReflector_DataUpdated or SiteReflector_FailedGetData.
                 Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.GetAdjustedParams, null, m_community);
             }
        }

        public virtual void SetDataRequested()
        {
            // Port default VIDs, egress modes and ingress modes are staged whenever they changed,
            // but a port's untagged VID list is staged only if that port's egress mode is
            // Untagged, matching the port getters that hide those VIDs in other modes.
            if ( m_siteReflector.VLANTaggingObj.IsPortDefVIDDirty)
            {
                m_siteReflector.SetVLANPortDefVID();
            }
            if (m_siteReflector.VLANTaggingObj.IsLAN1VIDsDirty && m_siteReflector.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                m_siteReflector.SetVLAN_LAN1_UntaggedVIDs();
            }

            if (m_siteReflector.VLANTaggingObj.IsLAN2VIDsDirty && m_siteReflector.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                m_siteReflector.SetVLAN_LAN2_UntaggedVIDs();
            }

            if (m_siteReflector.VLANTaggingObj.IsSFPVIDsDirty && m_siteReflector.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                m_siteReflector.SetVLAN_SFP_UntaggedVIDs();
            }

            if (m_siteReflector.VLANTaggingObj.IsEgressModesDirty)
            {
                m_siteReflector.SetVLANEgressModes();
            }

            if (m_siteReflector.VLANTaggingObj.IsIngressModesDirty)
            {
                m_siteReflector.SetVLANIngressModes();
            }

            // IsDirtyData is virtual, so a subclass override decides here too; when nothing is
            // dirty, setObjData is not called.
            if (!IsDirtyData)
            {
                m_controller.ResponseSetData(eSetStatus.NotChanged);
                return;
            }

            // The boolean result of setObjData maps to SetRequested on true and to Error on false.
            if (m_siteReflector.setObjData())
                m_controller.ResponseSetData(eSetStatus.SetRequested);
            else
                m_controller.ResponseSetData(eSetStatus.Error);
        }

        public bool IsManagementVLANConfigured
        {
            
            get 
            {
                // True for any VLAN ID above zero; zero or a negative value counts as not
                // configured.
                return (m_siteReflector.VLANIdValue > 0);
            }
        }

        public bool IsDirtyIngressMode
        {
            get { return m_siteReflector.VLANTaggingObj.IsIngressModesDirty; }
        }

        public bool IsDirtyEgressMode
        {
            get { return m_siteReflector.VLANTaggingObj.IsEgressModesDirty; }
        }

        public bool LAN1Supported
        {
            // LAN1 needs at least one LAN port, LAN2 at least two, and SFP at least one SFP port.
            get { return m_siteReflector.SiteConfig.NumOfLanPorts > 0; }
        }

        public bool LAN2Supported
        {
            get { return m_siteReflector.SiteConfig.NumOfLanPorts > 1; }
        }

        public bool SFPSupported
        {
            get { return m_siteReflector.NumOfSfpPorts > 0; }
        }

        public virtual bool IsDirtyData
        {
            get 
            {
                // Without a link manager the data always reads as clean.
                if (Link.LinkManager == null) return false; 

                // These groups and mode conditions must stay in step with SetDataRequested, or a
                // staged change could be answered with NotChanged, or setObjData could run with
                // that group unstaged.
                if (m_siteReflector.VLANTaggingObj.IsEgressModesDirty ||
                    m_siteReflector.VLANTaggingObj.IsIngressModesDirty ||
                    m_siteReflector.VLANTaggingObj.IsPortDefVIDDirty ||
                    (m_siteReflector.VLANTaggingObj.IsLAN1VIDsDirty && m_siteReflector.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Untagged) ||
                    (m_siteReflector.VLANTaggingObj.IsLAN2VIDsDirty && m_siteReflector.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Untagged) ||
                    (m_siteReflector.VLANTaggingObj.IsSFPVIDsDirty  && m_siteReflector.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Untagged)
                    ) 
                { 
                    return true; 
                }
                
                return false;
            }
            
        }

        #endregion


        #region IDisposable Members

        public void Dispose()
        {
            // Detaches the reflector handlers so later reflector events no longer reach this model
            // or its controller.
            RemoveEvents();
        }

        #endregion
    }
}
