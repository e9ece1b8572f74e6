/*
 * Singleton, disposable link between site survey and spectrum components. Each request or
 * notification method sits beside an event on the same subject, and IsSiteSurvayMode reports
 * whether survey mode is on.
 */
using System;

namespace WmuxDALIntefaces.SiteSurveyor
{
  public interface ISiteSurveyService : ISingletoneService, IDisposable
  {
    event Action<bool> ShowSiteSurvey;
    event Action SpectrumInitialized;
    event Action SpectrumClosed;
    event Action StartSpectrum;
    event Action CloseSpectrum;
    event Action SaveSpectrumDataForSiteSurvey;
    void ShowSiteSurveyorRequest(bool toActivateSurveyor);
    void SpectrumInitializedNotification();
    void SpectrumClosedNotification();
    void StartSpectrumRequest();
    void CloseSpectrumRequest();
    void SaveSpectrumDataRequest();
    bool IsSiteSurvayMode { get; }
  }
}
