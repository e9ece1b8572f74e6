namespace WmuxBusinessLogic
{
    using System;

    using WmuxDALIntefaces.Services;

    using Dispatch = System.Windows.Threading.Dispatch;

    /// <summary>
    /// Relays application-level requests from callers to whichever handlers subscribe, through
    /// events.
    /// </summary>
    public class AppAdministrationService : IAppAdministrationService
    {
        /// <summary>
        /// Occurs when [log off request].
        /// </summary>
        public event Action<object> LogOffRequest;

        /// <summary>
        /// Occurs when [maximize window request].
        /// </summary>
        public event Action<bool> MaximizeWindowRequest;

        public event Action<string, int, int> HsuAutoConfigurationRequest;

        public event Action OnDisconnectionDetected;

        /// <summary>
        /// Logs off the specified sender.
        /// </summary>
        /// <param name="sender">The sender.</param>
        public void LogOff(object sender)
        {
            if (LogOffRequest != null)
                LogOffRequest(sender);
        }

        /// <summary>
        /// Maximizes the window.
        /// </summary>
        /// <param name="isMaximize">if set to <c>true</c> [is maximize].</param>
        public void MaximizeWindow(bool isMaximize)
        {
            if (MaximizeWindowRequest != null)
                MaximizeWindowRequest(isMaximize);
        }

        /// <summary>
        /// Handlers run on the UI thread, so subscribers may touch controls. The other events fire
        /// on the caller's thread.
        /// </summary>
        public void DisconnectionDetected()
        {
            if (OnDisconnectionDetected != null)
            {
                Dispatch.OnUiThread(() => OnDisconnectionDetected());
            }
        }

        public void HsuAutoConfigurationRequired(string name, int hsuId, int numOfTs)
        {
            if (HsuAutoConfigurationRequest != null)
            { 
                HsuAutoConfigurationRequest(name, hsuId, numOfTs);
            }
        }

        /// <summary>
        /// Clears only LogOffRequest subscribers. The other events keep their handlers.
        /// </summary>
        public void Dispose()
        {
            LogOffRequest = null;
        }
    }
}
