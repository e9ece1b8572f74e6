/*
 * Disposable controller for an upgrade run. It can start, stop, or start after a given delay,
 * raises events when an upload finishes and when the FTP server starts, and exposes a settable
 * IsCanceled. DoUpgradeAsYouCan takes a single object state, the shape of a thread-pool or timer
 * callback.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IUpgradeProcessController : IDisposable
    {
        event Action OnUploadFinished;
        event Action OnFtpServerStarted;
        bool IsCanceled { get; set; }
        void StartProcess();
        void WaitUntilUpTimeMoreThenXMinutes();
        void StopProcess();
        void StartDelayedSwu(int timeForDelay);
        bool CheckNotifications();

        void StartFtpsServer();
        void DoUpgradeAsYouCan(object state);
        void OpenSecurityForHbs(string ipAdress); 
    }
}
