/*
 * Runs the post-alignment throughput test and turns its result into output data. StartTest resets
 * state and primes TestProcess from the controller's configuration. It then starts the controller
 * test, subscribes to monitor updates and asks the site surveyor for a throughput test on the
 * current frequency. Each update that arrives while the surveyor reports a test in progress
 * refreshes the live rates and is kept as a sample. The surveyor's completion runs OnTestFinished
 * on the UI thread, which unsubscribes, builds and stores the output and finishes the controller
 * test; Dispose undoes the same steps if the page closes mid-test.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;

namespace VelmeVan.Commission.ViewModels
{
    /// <summary>
    /// The commissioning page after the alignment (install-only mode). Its test measures the
    /// throughput on the unit's channel for the configured time (one sample a second), shows the
    /// live rates (TestProcessControlViewModel), then the result (TestFinishedControlViewModel),
    /// and stores it for the current order (CommissionOutputData).
    /// </summary>
    public class CommissionPageViewModel : ObjectViewModel
    {
        private const int SECONDS_IN_MINUTE = 60;
        /// <summary>
        /// Step argument handed unchanged to PerformTputTest.
        /// </summary>
        private const int TEST_STEP = 5;
        private readonly IFtaProcessController _controller;
        private readonly ISiteSurveyor _siteSurveyor;
        /// <summary>
        /// Monitor updates from the current run: cleared on each start and copied into the output's
        /// raw data at the end.
        /// </summary>
        private readonly List<ILocalDeviceMonitorData> _samples = new List<ILocalDeviceMonitorData>();
        private bool _isTestRunning;
        private TestFinishedControlViewModel _testFinished;

        public CommissionPageViewModel()
        {
            _controller = IoC.Get<IDataAccess>().FtaController;
            _siteSurveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            TestProcess = new TestProcessControlViewModel();
        }

        public TestProcessControlViewModel TestProcess { get; private set; }

        /// <summary>The result once a test ended, else null.</summary>
        public TestFinishedControlViewModel TestFinished
        {
            get { return _testFinished; }
            private set
            {
                _testFinished = value;
                NotifyOfPropertyChange(() => TestFinished);
            }
        }

        public ICommissionOutputData OutputData { get; private set; }

        public bool IsTestRunning
        {
            get { return _isTestRunning; }
            private set
            {
                _isTestRunning = value;
                NotifyOfPropertyChange(() => IsTestRunning);
            }
        }

        public ICommand StartTestCommand
        {
            // The command is offered only while no test runs; StartTest itself does not check
            // this.
            get { return ActionCommand.When(() => !IsTestRunning).Do(StartTest); }
        }

        public ICommand RepeatTestCommand
        {
            get { return ActionCommand.Do(() => IoC.Get<IFtaSharedDataService>().ScreenManager.RepeatPostALignmentTest()); }
        }

        public void StartTest()
        {
            var config = _controller.ConfigHelper;
            TestFinished = null;
            _samples.Clear();
            IsTestRunning = true;
            TestProcess.IsPreparingForTest = true;
            TestProcess.CurrentFreq = config.CurrentFreq.ToString(CultureInfo.InvariantCulture);
            // The optimal aggregate is the rounded sum of both targets, e.g. 45.3 + 20.4 = 65.7
            // gives 66; the optimal range then runs from this value up to MaxAggValue.
            TestProcess.OptimalAggValue = (int)System.Math.Round(config.DownlinkTarget + config.UpLinkTarget);
            TestProcess.OptimalAggStartValue = TestProcess.OptimalAggValue;
            TestProcess.OptimalAggStopValue = TestProcess.MaxAggValue;
            _controller.StartTest();
            // The subscription is made before the surveyor is asked, but the handler drops any
            // update that arrives before the surveyor reports a test in progress.
            IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated += OnMonitorDataUpdated;
            // The duration is in minutes, so 2 minutes asks for 120 samples; a zero or negative
            // duration still asks for 1.
            var samplesCount = System.Math.Max(1, config.CommissionTestDuration * SECONDS_IN_MINUTE);
            // Completion goes through Dispatch.OnUiThread, so OnTestFinished updates bound
            // properties on the UI thread.
            _siteSurveyor.PerformTputTest(new List<double> { config.CurrentFreq }, TEST_STEP,
                () => Dispatch.OnUiThread(OnTestFinished), samplesCount);
        }

        private void OnMonitorDataUpdated(ILocalDeviceMonitorData data)
        {
            if (!_siteSurveyor.IsTestInProcess)
            {
                return;
            }
            TestProcess.IsPreparingForTest = false;
            TestProcess.CurrentDownlinkValue = data.RemoteData.Tput;
            TestProcess.CurrentUplinkValue = data.LocalData.Tput;
            // The aggregate sums both directions, e.g. 30 down and 12 up shows 42.
            TestProcess.CurrentAggValue = data.RemoteData.Tput + data.LocalData.Tput;
            _samples.Add(data);
        }

        private void OnTestFinished()
        {
            IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated -= OnMonitorDataUpdated;
            // Only the first channel is read because only the current frequency was tested; if
            // there is no data, every value is 0.
            var channel = _siteSurveyor.TputTestData.FirstOrDefault();
            // RSS averages are rounded to whole dBm, e.g. -61.6 becomes -62.
            var output = new CommissionOutputData
            {
                TputDown = channel == null ? 0 : channel.AverageTputRemote,
                TputUp = channel == null ? 0 : channel.AverageTput,
                RssLocal = channel == null ? 0 : (int)System.Math.Round(channel.AverageRss),
                RssRemote = channel == null ? 0 : (int)System.Math.Round(channel.AverageRssRemote),
            };
            output.MonitoRawData.AddRange(_samples);
            // Invariant culture keeps a decimal point regardless of locale, and 45.26 down prints
            // as 45.3.
            output.TextData = string.Format(CultureInfo.InvariantCulture,
                "Frequency {0}, downlink {1:0.0} Mbps, uplink {2:0.0} Mbps, RSS {3}/{4} dBm",
                TestProcess.CurrentFreq, output.TputDown, output.TputUp, output.RssLocal, output.RssRemote);
            OutputData = output;
            // The output is stored and the controller test finished before IsTestRunning drops, so
            // a later Dispose does not finish the test a second time.
            _controller.StoreInstallationOutputData(output);
            _controller.FinishTest();
            IsTestRunning = false;
            TestFinished = new TestFinishedControlViewModel
            {
                DownlinkCapacity = output.TputDown,
                UpLinkCapacity = output.TputUp,
                OptimalAggValue = TestProcess.OptimalAggValue,
                CurrentFrequency = TestProcess.CurrentFreq
            };
        }

        public override void Dispose()
        {
            // Teardown runs only for a test still running: the handler is removed, the surveyor
            // stopped and the controller test finished.
            if (IsTestRunning)
            {
                IoC.Get<IDataAccess>().DataLayer.MoitorDataUpdated -= OnMonitorDataUpdated;
                _siteSurveyor.StopTputTest();
                _controller.FinishTest();
            }
            base.Dispose();
        }
    }
}
