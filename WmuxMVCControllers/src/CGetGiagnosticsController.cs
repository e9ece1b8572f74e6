/*
 * Relays diagnostics requests between a view and a model built by the two factories passed in. The
 * constructor hands this controller to both, then calls View and afterwards DisposeView. Each
 * Requested method forwards a view request to the matching model call. The model returns results
 * through ResponseData, which passes the text, step and success flag straight to the view. Dispose
 * disposes only the model.
 */
using System;
using System.Text;
using WmuxMVCInterfaces;

namespace WmuxMVCControllers
{
    public class CGetGiagnosticsController : IGetDiagnosticsViewAdapter, IDisposable, IGetDiagnosticsModelAdapter
    {
        IGetDiagnosticsViewer m_viewer;
        IGetDiagnosticsModel m_model;

        public CGetGiagnosticsController(GetDiagnosticsViewFactory viewerFactory, GetDiagnosticsModelFactory modelFactory)
        {
            m_viewer = viewerFactory();
            m_model = modelFactory();

            // Both sides get the controller before View runs, so requests made from the view can
            // reach the model.
            m_viewer.SetController(this);
            m_model.SetController(this);
            m_viewer.View();
            m_viewer.DisposeView();
        }

        #region IGetDiagnosticsViewAdapter
       
        public void RequestedPMData()
        {
            m_model.PMDataRequested();
        }

        public void RequestedSpectrumData()
        {
            m_model.SpectrumDataRequested();
        }

        public void RequestedAAData()
        {
            m_model.ActiveAlarmsDataRequested();
        }

        public void RequestedMonitorData(int p_monitorInterval)
        {
            m_model.MonitorDataRequested(p_monitorInterval);
        }

        public void RequestedSitesData()
        {
            m_model.SitesDataRequested();
        }

        public void RequestedLinkData()
        {
            m_model.LinkDataRequested();
        }

        public void RequestedEventLogsData(ICollectData p_frmLogger)
        {
            m_model.EventLogsRequested(p_frmLogger);
        }

        public void RequestedSystemData()
        {
            m_model.SystemDataRequested();
        }

        public void RequestedHssEthernetData()
        {
            m_model.HssEthernetDataRequested();
        }
       
        /// <summary>
        /// Returns the model's answer unchanged; p_forceCancel is passed through as given.
        /// </summary>
        public bool OperationCancelled(bool p_forceCancel)
        {
            return m_model.OperationCancelled(p_forceCancel);
        }

        public void ClearCancelled()
        {
            m_model.ClearCancelled();
        }
        #endregion
        
        #region IGetDiagnosticsModelAdapter

        /// <summary>
        /// The only path from model to view; the same StringBuilder reference is handed on.
        /// </summary>
        public void ResponseData(StringBuilder p_strBuilder, int p_step, bool p_isSucceed)
        {
            m_viewer.ResponseDataArrived(p_strBuilder, p_step, p_isSucceed);
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Only the model is disposed here; the view was already disposed at the end of the
        /// constructor.
        /// </summary>
        public void Dispose()
        {
            m_model.Dispose();
        }
        #endregion
    }
}
