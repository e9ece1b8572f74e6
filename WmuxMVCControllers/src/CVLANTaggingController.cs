/*
 * Pairs a VLAN tagging view with its model. Factories build both, each receives this controller,
 * and the view is shown and then disposed inside the constructor. Get and set requests from the
 * view go to the model, whose replies come back to the view through ResponseGetData and
 * ResponseSetData. The flag properties read the model on every access and keep no copy.
 */
using System;
using WmuxMVCInterfaces;

namespace WmuxMVCControllers
{
    public class CVLANTaggingController : IVLANTaggingViewAdapter,
                                          IVLANTaggingModelAdapter,
                                          IDisposable
    {
        IVLANTaggingViewer m_viewer;
        IVLANTaggingModel m_model;

        public CVLANTaggingController(VLANTaggingViewFactory p_viewerFactory, VLANTaggingModelFactory p_modelFactory)
        {
            m_viewer = p_viewerFactory();
            m_model = p_modelFactory();

            // Registration comes before View, so the view's get and set calls can reach the model.
            m_viewer.SetController(this);
            m_model.SetController(this);

            m_viewer.View();
            m_viewer.DisposeView();
        }

        #region Public methods

        /// <summary>
        /// Only the model is disposed here; the view was already disposed at the end of the
        /// constructor.
        /// </summary>
        public void Dispose()
        {
            m_model.Dispose();
        }
        #endregion
        #region IControllers Adapter

        public void GetVLANTaggingData()
        {
            m_model.GetDataRequested();
        }

        public void SetVLANTaggingData()
        {
            m_model.SetDataRequested();
        }

        public bool IsManagementVLANConfigured
        {
            get { return m_model.IsManagementVLANConfigured; }
        }

        public bool IsDirtyIngressMode
        {
            get { return m_model.IsDirtyIngressMode; }
        }

        public bool IsDirtyEgressMode
        {
            get { return m_model.IsDirtyEgressMode; }
        }

        public bool IsDirtyData
        {
            get { return m_model.IsDirtyData; }
        }

        public bool LAN1Supported
        {
            get { return m_model.LAN1Supported; }
        }

        public bool LAN2Supported
        {
            get { return m_model.LAN2Supported; }
        }

        public bool SFPSupported
        {
            get { return m_model.SFPSupported; }
        }
        #endregion

        #region IModelAdapter Members

        public void ResponseGetData(IVLANTaggingData p_VLANTaggingObj)
        {
            m_viewer.UpdateVLANTaggingParams(p_VLANTaggingObj);
        }

        /// <summary>
        /// Passes the model's set result to the view unchanged.
        /// </summary>
        public void ResponseSetData(eSetStatus p_status)
        {
            m_viewer.UpdateSetStatus(p_status);
        }
        #endregion
    }
}
