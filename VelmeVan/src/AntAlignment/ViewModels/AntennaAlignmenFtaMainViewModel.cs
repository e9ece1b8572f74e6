/*
 * Drives the antenna alignment screen: it resets the shared alignment element, loads config data
 * and opens either the alignment page (valid stored data) or the initial page. It then switches
 * between the two pages when the element raises continue or restart events. A disconnection
 * reported by the admin service shows an error dialog and finishes the test. Dispose detaches
 * these handlers and disposes the alignment page.
 */
using System; 
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Services;
using WmuxCommonCS;

namespace VelmeVan.AntAlignment.ViewModels
{
    public class AntennaAlignmenFtaMainViewModel : ObjectViewModel
    {
        private ObjectViewModel _currentPage;
        private readonly IAppAdministrationService _appAdminService;
        private readonly IFtaConfigHelper _config;


        public IAntennaAlignmentElement AlignmentElement { get; private set; }

        public ObjectViewModel CurrentPage
        {
            get { return _currentPage; }
            private set
            {
                _currentPage = value;
                NotifyOfPropertyChange(() => CurrentPage);
            }
        }

        public AlignmentProcessViewModel AlignmentPage { get; private set; }

        public InitialPageViewModel InitialPage { get; private set; }

        public AlignmentStatusPresenterViewModel UpperProcessIndicator { get; private set; }

        public AntennaAlignmenFtaMainViewModel()
        {
            // The element is cleared before it is read into AlignmentElement and handed to the
            // status presenter.
            IoC.Get<IDataAccess>().DataLayer.ClearAntAlignmnetElement();
            AlignmentElement = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            _config = IoC.Get<IDataAccess>().FtaController.ConfigHelper;
            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();

            AlignmentPage = new AlignmentProcessViewModel();
            InitialPage = new InitialPageViewModel();
            UpperProcessIndicator = new AlignmentStatusPresenterViewModel(AlignmentElement);

            // InitInternalData has to run before IsAlignmentDataValid and the stored alignment
            // values are read below.
            _config.InitInternalData();
            
            if (_config.IsAlignmentDataValid)
            {
                InitialPage.CurrentCbw = _config.AlignmentCbw.ToString();
                InitialPage.SectorId = _config.SectorId;
                // The frequency is divided by 1000 and shown with three decimals, so 5180 becomes
                // "5.180".
                InitialPage.CurrentFrequency = string.Format("{0:0.000}", _config.AlignmentFrequency/1000.0);
                CurrentPage = AlignmentPage;
                // With valid stored data the initial page is skipped and continuation is requested
                // straight away.
                AlignmentElement.ContinueAlignmentRequest();
            }
            else
            {
                CurrentPage = InitialPage;
            }

            // Handlers are attached only after the starting page is chosen, and Dispose detaches
            // them again.
            _appAdminService.OnDisconnectionDetected += AppAdminServiceOnDisconnectionDetected;
            AlignmentElement.OnContinueAlignment += OnContinueAlignmentHandler;
            AlignmentElement.OnRestartAlignment += OnRestartAlignmentHandler;
            // Air data is requested in both branches above.
            InitialPage.RequestAirData();

        }


        /// <summary>
        /// Re-requests air data and repeats the constructor's validity check. With valid data it
        /// does not switch pages here, because the switch happens in OnContinueAlignmentHandler.
        /// Otherwise it returns to the initial page and shows the pre-definition indicator.
        /// </summary>
        private void OnRestartAlignmentHandler()
        {
            InitialPage.RequestAirData();
            if (_config.IsAlignmentDataValid)
            {
                InitialPage.CurrentCbw = _config.AlignmentCbw.ToString();
                InitialPage.SectorId = _config.SectorId;
                InitialPage.CurrentFrequency = string.Format("{0:0.000}", _config.AlignmentFrequency / 1000.0);
                AlignmentElement.ContinueAlignmentRequest();
            }
            else
            {
                CurrentPage = InitialPage;
                UpperProcessIndicator.IsPreDefenitionVisible = true;
            }

        }

        private void OnContinueAlignmentHandler()
        {
            // Changed initial data is sent first, and the page switch runs in PerformSetData's
            // callback on the UI thread. The return skips the immediate switch below.
            if (InitialPage.IsInitialDataChanged)
            {
                InitialPage.PerformSetData(() =>
                {
                    Dispatch.OnUiThread(() =>
                    {
                        UpperProcessIndicator.IsPreDefenitionVisible = false;
                        CurrentPage = AlignmentPage;
                    });
                });
                return;
            }
            UpperProcessIndicator.IsPreDefenitionVisible = false;
            CurrentPage = AlignmentPage;
        }

        void AppAdminServiceOnDisconnectionDetected()
        {
            // Unsubscribing first means a repeated disconnection notification cannot open a second
            // dialog.
            _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
            Dispatch.OnUiThread(CloseAntennaAlignmentDueToDisconnection);
        }

        private void CloseAntennaAlignmentDueToDisconnection()
        {
            var message = new FtaMessageBoxViewModel
            {
                FeatureName = IoC.Get<IFtaSharedDataService>().ApplicationName,
                IsErrorNotification = true,
                ErrorMessage = GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.ProcessWillBeAborted
            };
            // ShowDialog is modal, so FinishTest runs only after the user closes the message.
            IoC.Get<IWindowManager>().ShowDialog(message, null);
            IoC.Get<IDataAccess>().FtaController.FinishTest();
        }

        public override void Dispose()
        {
            if(AlignmentElement != null)
            {
                AlignmentElement.OnContinueAlignment -= OnContinueAlignmentHandler;
                AlignmentElement.OnRestartAlignment -= OnRestartAlignmentHandler;
            }
        
            if (_appAdminService != null)
            {
                _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
            }
            if (AlignmentPage != null)
            {
                AlignmentPage.Dispose();
                // Setting the page to null makes a second Dispose call skip disposing it again.
                AlignmentPage = null;
            }
        }
    }
}
