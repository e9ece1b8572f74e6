using System;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSpectrum.ViewModels
{
    /// <summary>
    /// The spectrum tool's window: the device list and scan settings of the current session, the
    /// chart panel, and the start and max-interference commands. It answers the session's notices
    /// (warnings ask whether to go on) and its close requests; closing ends the session.
    /// </summary>
    public class SpectrumWindowViewModel : Screen, ISpectrumMainWindow, IHaveHelpId
    {
        private readonly WindowKey _windowKey;
        private readonly ISpectrumDataProvider _dataProvider;
        private readonly SpectrumCommunicationService _communication;
        private bool _isOnTop;

        public SpectrumWindowViewModel(WindowKey key)
        {
            _windowKey = key;
            _dataProvider = SpectrumDataFactory.GetSpectrumDataProvider();
            _communication = _dataProvider.Communication;
            DisplayName = GlobalResource.frmSpectrumViewTitle;

            // The panel and the settings listen to the hub before the session starts, so the main
            // device's element and the frequency limits reach them.
            MasterPanel = new SpectrumMasterPanelViewModel();
            Config = new SpectrumConfigViewModel(_dataProvider);
            StartCommand = ActionCommand.When(() => _dataProvider.CanStartSpectrum)
                                        .Do(_dataProvider.StartSpectrumProcess)
                                        .RequeryOnPropertyChanged(_dataProvider);
            MaxInterferenceCommand = ActionCommand.When(() => _dataProvider.CanCalculateMaxInterference)
                                                  .Do(_dataProvider.CalculateMaxInterference)
                                                  .RequeryOnPropertyChanged(_dataProvider);

            _communication.CloseWindowRequest += CommunicationOnCloseWindowRequest;
            _communication.ErrorNotification += CommunicationOnErrorNotification;
            _dataProvider.Init();
        }

        public ISpectrumDataProvider DataProvider
        {
            get { return _dataProvider; }
        }

        public SpectrumMasterPanelViewModel MasterPanel { get; private set; }
        public SpectrumConfigViewModel Config { get; private set; }

        public ICommand StartCommand { get; private set; }
        public ICommand MaxInterferenceCommand { get; private set; }

        public ICommand CloseCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public bool IsOnTop
        {
            get { return _isOnTop; }
            private set
            {
                _isOnTop = value;
                NotifyOfPropertyChange(() => IsOnTop);
            }
        }

        #region IMultiWindowItem

        public Action CloseItem { get; set; }

        void IMultiWindowItem.TryClose()
        {
            TryClose();
        }

        public void BringToFront()
        {
            // Topmost on and off raises the window without pinning it.
            IsOnTop = true;
            IsOnTop = false;
        }
        #endregion

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        /// <summary>
        /// The text of a session notice; askToContinue is true for the warnings that the user may
        /// answer with No, which cancels the scan.
        /// </summary>
        public static string GetMessageText(SpectrumMessageTypes messageType, out bool askToContinue)
        {
            askToContinue = true;
            switch (messageType)
            {
                case SpectrumMessageTypes.SectorOutOfRange:
                    return GlobalResource.SpectrumSectorOutOfRangeWarning;
                case SpectrumMessageTypes.SectorSpectrumWarning:
                    return GlobalResource.SpectrumSectorStopServiceWarning;
                case SpectrumMessageTypes.CpePointToPointSpectrumWarning:
                    return GlobalResource.SpectrumCpePointToPointWarning;
                case SpectrumMessageTypes.DirectSpectrumWarning:
                    return GlobalResource.SpectrumHsuDirectConnectionWarning;
                case SpectrumMessageTypes.SingleSpectrumWarning:
                    return GlobalResource.SpectrumSingleDevicesStopServiceWarning;
            }

            askToContinue = false;
            switch (messageType)
            {
                case SpectrumMessageTypes.NoDeviceSelectedWarning:
                    return GlobalResource.SpectrumNoHsuSelectedError;
                case SpectrumMessageTypes.NoCommunicationtoBts:
                    return GlobalResource.NoCommunicationToHbsError;
                default:
                    return GlobalResource.frmSpectrumViewMsg_FailedStart;
            }
        }

        private void CommunicationOnErrorNotification(SpectrumMessageTypes messageType)
        {
            bool askToContinue;
            var text = GetMessageText(messageType, out askToContinue);
            if (!askToContinue)
            {
                MessageBox.Show(text, DisplayName, MessageBoxButton.OK, MessageBoxImage.Warning);
                return;
            }

            // The provider reads IsUserCanceled right after raising the notice.
            _dataProvider.IsUserCanceled = MessageBox.Show(text, DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Warning) != MessageBoxResult.Yes;
        }

        private void CommunicationOnCloseWindowRequest(bool withMessage)
        {
            if (withMessage)
            {
                MessageBox.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName, MessageBoxButton.OK, MessageBoxImage.Warning);
            }

            TryClose();
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            if (!close)
            {
                return;
            }

            // The chart switches are kept for the next window before the panel goes.
            _communication.SaveConfigurationToStorageRequest();
            _communication.CloseWindowRequest -= CommunicationOnCloseWindowRequest;
            _communication.ErrorNotification -= CommunicationOnErrorNotification;
            MasterPanel.Dispose();
            Config.Dispose();
            _dataProvider.CleanUp();

            // A keyed window leaves the factory's list, so the next request opens a new one.
            if (_windowKey.IsKey)
            {
                IoC.Get<IWindowFactory>().CloseWindow(_windowKey);
            }
        }
    }
}
