/*
 * Relays site-survey and spectrum requests and notifications as events and tracks whether
 * site-survey mode is on. ShowSiteSurveyorRequest turns it on; SpectrumClosedNotification and
 * CloseSpectrumRequest turn it off. Each method raises its event only when a handler is attached.
 */
namespace WmuxBusinessLogic
{
    using System;

    using LogoFX.Core;
    
    using WmuxDALIntefaces.SiteSurveyor;

    public class SiteSurveyService : ISiteSurveyService
    {
        public event Action<bool> ShowSiteSurvey;

        public event Action SpectrumInitialized;

        public event Action SpectrumClosed;

        public event Action StartSpectrum;

        public event Action CloseSpectrum;

        public event Action SaveSpectrumDataForSiteSurvey;

        public void ShowSiteSurveyorRequest(bool toActivateSurveyor)
        {
            // The flag changes before the event is raised, so handlers already see the new mode,
            // and it changes even when no handler is attached.
            IsSiteSurvayMode = true;

            if (ShowSiteSurvey != null)
                ShowSiteSurvey(toActivateSurveyor);
        }

        public void SpectrumInitializedNotification()
        {
            if (SpectrumInitialized != null)
                SpectrumInitialized();
        }

        public void SpectrumClosedNotification()
        {
            IsSiteSurvayMode = false;

            if (SpectrumClosed != null)
                SpectrumClosed();
        }

        public void StartSpectrumRequest()
        {
            if (StartSpectrum != null)
                StartSpectrum();
        }

        public void CloseSpectrumRequest()
        {
            IsSiteSurvayMode = false;
            
            if (CloseSpectrum != null)
            {
                CloseSpectrum();
            }
        }

        public void SaveSpectrumDataRequest()
        {
            if (SaveSpectrumDataForSiteSurvey != null)
            {
                SaveSpectrumDataForSiteSurvey();
            }
        }

        /// <summary>
        /// Only the three methods above change this flag.
        /// </summary>
        public bool IsSiteSurvayMode { get; private set; }

        public void Dispose()
        {
        }
    }
}
