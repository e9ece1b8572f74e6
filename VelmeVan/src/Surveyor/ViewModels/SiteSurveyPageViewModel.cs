/*
 * Runs the site-survey test and holds the page's state. StartTest resets that state, tells the
 * controller a test begins and refreshes the spectrum chart when the spectrum test is on. It then
 * either finishes at once, when the throughput test is off, or starts the surveyor's scan. The
 * scan's callback reaches OnChannelsScanned on the UI thread, which copies the scan data and hands
 * the surveyor's best channels to the throughput control. That control calls OnTputTestFinished,
 * which stores the scan for the current order and tells the controller the test is over. StopTest,
 * also run by Dispose, ends a running test early.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;

namespace VelmeVan.Surveyor.ViewModels
{
    /// <summary>
    /// The site-survey page after the alignment. Its test scans the configured channels
    /// (ISiteSurveyor.PerformTputTest with the config helper's channels), takes the best channels,
    /// measures them again one by one (FtaTputTestControlViewModel) and stores the scan as the site
    /// walk result of the current order. The settings page and the spectrum chart of the unit are
    /// parts of this page.
    /// </summary>
    public class SiteSurveyPageViewModel : ObjectViewModel
    {
        private readonly ISiteSurveyor _siteSurveyor;
        private readonly IFtaProcessController _controller;
        /// <summary>
        /// Replaced by a new list copied from the surveyor's data after each completed scan.
        /// </summary>
        private List<ITputChannelData> _scanResults = new List<ITputChannelData>();
        private bool _isConfigurationOpen;
        private bool _isTestRunning;
        private bool _isTestFinished;
        private ITputChannelData _bestChannel;

        public SiteSurveyPageViewModel()
        {
            // IoC must supply an IDataAccess with a data layer here. Both the surveyor and the
            // local device are taken from that one data layer.
            var dataLayer = IoC.Get<IDataAccess>().DataLayer;
            _siteSurveyor = dataLayer.SiteSurveyor;
            _controller = IoC.Get<IDataAccess>().FtaController;
            ConfigPage = new SiteSurveyConfigPageViewModel(this);
            TputTestControl = new FtaTputTestControlViewModel(this);

            // A unit without an antenna or spectrum data leaves SpectrumElement and SpectrumChart
            // null; StartTest checks SpectrumChart before using either.
            var withAntenna = dataLayer.LocalDevice as IHaveAntenna;
            var spectrum = withAntenna == null ? null : withAntenna.SpectrumData;
            if (spectrum != null)
            {
                SpectrumElement = new FtaSpectrumElementViewModel(spectrum);
                SpectrumChart = new FtaSpectrumChartViewModel(SpectrumElement, "Spectrum");
            }
        }

        public SiteSurveyConfigPageViewModel ConfigPage { get; private set; }
        public FtaTputTestControlViewModel TputTestControl { get; private set; }
        public FtaSpectrumElementViewModel SpectrumElement { get; private set; }
        public FtaSpectrumChartViewModel SpectrumChart { get; private set; }
        public IList<ITputChannelData> ScanResults { get { return _scanResults; } }

        public bool IsConfigurationOpen
        {
            get { return _isConfigurationOpen; }
            set
            {
                _isConfigurationOpen = value;
                NotifyOfPropertyChange(() => IsConfigurationOpen);
            }
        }

        public bool IsTestRunning
        {
            get { return _isTestRunning; }
            private set
            {
                _isTestRunning = value;
                NotifyOfPropertyChange(() => IsTestRunning);
            }
        }

        public bool IsTestFinished
        {
            get { return _isTestFinished; }
            private set
            {
                _isTestFinished = value;
                NotifyOfPropertyChange(() => IsTestFinished);
            }
        }

        public ITputChannelData BestChannel
        {
            get { return _bestChannel; }
            private set
            {
                _bestChannel = value;
                NotifyOfPropertyChange(() => BestChannel);
            }
        }

        public ICommand OpenConfigurationCommand
        {
            // The configuration can be opened only while no test is running.
            get { return ActionCommand.When(() => !IsTestRunning).Do(() => IsConfigurationOpen = true); }
        }

        public ICommand StartTestCommand
        {
            get { return ActionCommand.When(() => !IsTestRunning).Do(StartTest); }
        }

        public ICommand StopTestCommand
        {
            get { return ActionCommand.Do(StopTest); }
        }

        public ICommand RepeatTestCommand
        {
            // Repeating is handed to the screen manager, whose owner restarts the post-alignment
            // test.
            get { return ActionCommand.Do(() => IoC.Get<IFtaSharedDataService>().ScreenManager.RepeatPostALignmentTest()); }
        }

        internal void CloseConfiguration()
        {
            IsConfigurationOpen = false;
        }

        public void StartTest()
        {
            // The state is reset and IsTestRunning set before the scan starts, because
            // OnChannelsScanned drops any results that arrive while no test is running.
            IsConfigurationOpen = false;
            IsTestFinished = false;
            IsTestRunning = true;
            BestChannel = null;
            TputTestControl.ClearData();
            _controller.StartTest();
            if (SpectrumChart != null && _controller.ConfigHelper.IsSpectrumTestEnabled)
            {
                // The chart is given the unit's two antenna spectra at the start of the test.
                SpectrumChart.Update(SpectrumElement.Model.AntenaA, SpectrumElement.Model.AntenaB);
            }
            if (!_controller.ConfigHelper.IsTputTestEnabled)
            {
                // With the throughput test off, the test ends at once with no best channel.
                OnTputTestFinished(null);
                return;
            }
            // The completion callback is moved to the UI thread, where the bound properties it
            // changes are read.
            _siteSurveyor.PerformTputTest(() => Dispatch.OnUiThread(OnChannelsScanned));
        }

        private void OnChannelsScanned()
        {
            // A scan that completes after StopTest or Dispose is ignored.
            if (!IsTestRunning)
            {
                return;
            }
            // ToList makes a new list, so later changes to the surveyor's collection do not reach
            // ScanResults.
            _scanResults = _siteSurveyor.TputTestData.ToList();
            NotifyOfPropertyChange(() => ScanResults);
            // A null result from the best-channel calculation is passed on as an empty list.
            TputTestControl.StartFinalTputMeasuring(_siteSurveyor.CalculateBestChannels() ?? new List<ITputChannelData>());
        }

        /// <summary>
        /// Called by the throughput control when the best channels are measured: the best synced
        /// one (null if none) is shown and the scan is stored for the current order.
        /// </summary>
        internal void OnTputTestFinished(ITputChannelData bestChannel)
        {
            BestChannel = bestChannel;
            IsTestRunning = false;
            IsTestFinished = true;
            // Without a current order the scan is shown but not stored; FinishTest runs in both
            // cases.
            if (IoC.Get<IFtaSharedDataService>().CurrentOrder != null)
            {
                _controller.StoreSiteWalkOutputData(_scanResults);
            }
            _controller.FinishTest();
        }

        public void StopTest()
        {
            // Returns at once when no test is running, so Dispose after a finished test neither
            // stops the surveyor nor calls FinishTest a second time.
            if (!IsTestRunning)
            {
                return;
            }
            IsTestRunning = false;
            _siteSurveyor.StopTputTest();
            // The throughput control's partial data is cleared so a stopped test leaves no
            // half-measured channels.
            TputTestControl.ClearData();
            _controller.FinishTest();
        }

        public override void Dispose()
        {
            // Ends a running test before the base disposal.
            StopTest();
            base.Dispose();
        }
    }
}
