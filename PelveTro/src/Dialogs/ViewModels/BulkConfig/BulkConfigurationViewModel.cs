/*
 * Drives a dialog that loads an XML configuration file, shows the parsed orders, and then applies
 * them to a device through the bulk configuration controller taken from IoC. Browsing picks a file
 * and asks the controller to parse it. OnConfigFileParsingFinished fills OrdersCollection and sets
 * IsDataValid, which lets PerformBulkConfigCommand start the run, and OnBulkConfigurationFinished
 * resets the state afterwards. Each finish handler is attached just before its controller call and
 * detaches itself. IsInProcess blocks browsing, starting and closing while either operation runs.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels.BulkConfig
{
    public class BulkConfigurationViewModel : Screen
    {
        #region Consts

        private const string INSERT_CONFIGURATION_FILE = "Load configuration file";
        private const string FEATURE_NAME = "Bulk Configuration";
        private const string BRAWSE_FILE_FILTER = "Configuration file |*.xml";
        private const string CURRENTLY_IN_PROCESS = "Application is currently in process and cannot be closed";
        private const string CONFIGURATION_FILE_NOT_SET = "Select configuration file";

        private const string READY_TO_START_PROCESS = "Ready to start";
        private const string OPERATION_IN_PROCESS = "Operation in process";
        private const string PROCESS_FINISHED = "Process finished";
        private const string ERROR_OCCURRED = "Set failed. Process aborted";

        #endregion Consts

        #region Members

        /// <summary>
        /// Both operations and both completion events go through this one controller, so a handler
        /// left attached would fire again on the next run.
        /// </summary>
        private readonly IBulkConfigurationProcessController _bulkConfigController;

        #endregion Members
        #region Properties

        /// <summary>
        /// True from file selection until parsing reports back, and from start until the run
        /// reports back; the commands and CloseDialogRequest read it.
        /// </summary>
        public bool IsInProcess
        {
            get { return _isInProcess; }
            set
            {
                _isInProcess = value;
                NotifyOfPropertyChange(()=>IsInProcess);
            }
        }

        /// <summary>
        /// Only a successful parse makes this true; a finished run sets it false again, so the file
        /// must be reloaded before another run.
        /// </summary>
        public bool IsDataValid
        {
            get { return _isDataValid; }
            set
            {
                _isDataValid = value;
                NotifyOfPropertyChange(() => IsDataValid);
            }
        }

        public string OperationStatus
        {
            get { return _operationStatus; }
            set
            {
                _operationStatus = value;
                NotifyOfPropertyChange(() => OperationStatus);
            }
        }

        public string ConfigurationFile
        {
            get { return _configurationFile; }
            set
            {
                _configurationFile = value;
                NotifyOfPropertyChange(() => ConfigurationFile);
            }
        }

        /// <summary>
        /// Its contents are replaced on every parse, including a failed one.
        /// </summary>
        public ObservableCollection<IConfigSetOrder> OrdersCollection { get; set; }

        /// <summary>
        /// True only after a valid parse that contains at least one order with Disconnection
        /// priority.
        /// </summary>
        public bool IsAnyDisconnectionOrderExists
        {
            get { return _isAnyDisconnectionOrderExists; }
            set
            {
                _isAnyDisconnectionOrderExists = value;
                NotifyOfPropertyChange(() => IsAnyDisconnectionOrderExists);
            }
        }

        /// <summary>
        /// Set once in the constructor from the runtime IP address.
        /// </summary>
        public bool IsBroadcast
        {
            get { return _isBroadcast; }
            set
            {
                _isBroadcast = value;
                NotifyOfPropertyChange(() => IsBroadcast);
            }
        }

        /// <summary>
        /// Text the user enters; PerformBulkConfigCommand requires it to equal _deviceSerialNumber.
        /// </summary>
        public string SerialNumber
        {
            get { return _serialNumber; }
            set
            {
                _serialNumber = value;
                NotifyOfPropertyChange(() => SerialNumber);
            }
        }
        #endregion properties

        #region Fields

        private bool _isInProcess;
        private string _operationStatus;
        private string _configurationFile;
        private bool _isDataValid;
        private IDevice _device;
        /// <summary>
        /// Holds the device's serial number in broadcast mode and is empty otherwise.
        /// </summary>
        private string _deviceSerialNumber;

        private bool _isAnyDisconnectionOrderExists;
        private bool _isBroadcast;
        private string _serialNumber;

        #endregion Fields
	
	#region Commands

        public ICommand PerformBulkConfigCommand
        {
            get
            {
                // Outside broadcast mode both serial values are empty, so the match passes until
                // the user types something. In broadcast mode the user must type the device's
                // serial number. RequeryOnPropertyChanged re-evaluates the condition as these
                // properties change.
                return ActionCommand.When(() => !IsInProcess && IsDataValid && SerialNumber.Equals(_deviceSerialNumber))
                             .Do(StartConfigurationProcess)
                             .RequeryOnPropertyChanged(this);
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                // Closing goes through CloseDialogRequest, which refuses while an operation runs.
                return ActionCommand.Do(CloseDialogRequest);
            }
        }

        public ICommand BrawseFileDialogCommand
        {
            get
            {
                return ActionCommand.When(() => !IsInProcess).Do(BrawseFileDialog);
            }
        }
        #endregion

        #region Constructor

        public BulkConfigurationViewModel(IDevice device)
        {
            _device = device;
            _bulkConfigController = IoC.Get<IDataAccess>().BulkConfigController;
            OrdersCollection = new ObservableCollection<IConfigSetOrder>();
            OperationStatus = INSERT_CONFIGURATION_FILE;
            IsBroadcast = IoC.Get<IRuntimeSettings>().IpAddress.Equals("255.255.255.255");
            _deviceSerialNumber = IsBroadcast ? device.Product.SerialNumber : string.Empty;
            // Starting empty rather than null keeps the Equals call in PerformBulkConfigCommand
            // from throwing.
            SerialNumber = string.Empty;
        }
        protected override void OnViewLoaded(object view)
        {
            // The dialog title is set when the view loads rather than in the constructor.
            DisplayName = FEATURE_NAME;
        }
        #endregion Constructor
	
	#region Methods

        private void StartConfigurationProcess()
        {
            // This guard shows a message and returns before any state changes or any handler is
            // attached.
            if (string.IsNullOrEmpty(ConfigurationFile))
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(CONFIGURATION_FILE_NOT_SET, FEATURE_NAME, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, false);
                return;
            }
            IsInProcess = true;
            OperationStatus = OPERATION_IN_PROCESS;
            // The handler removes itself when the process finishes, so each run attaches it once.
            // It is attached before the process starts, so it also catches a process that
            // finishes immediately.
            _bulkConfigController.BulkConfigurationFinished += OnBulkConfigurationFinished;
            _bulkConfigController.StartConfigurating();
        }

        /// <summary>
        /// Runs when the controller reports the end of a run, whether it succeeded or failed.
        /// </summary>
        private void OnBulkConfigurationFinished(bool success)
        {
            // The handler detaches first, so the next StartConfigurationProcess attaches it
            // exactly once.
            _bulkConfigController.BulkConfigurationFinished -= OnBulkConfigurationFinished;
            IsInProcess = false;
            IsDataValid = success;
            // A failed run shows a fixed abort message; the controller gives no detail here.
            OperationStatus = success ? PROCESS_FINISHED : ERROR_OCCURRED;
            IsAnyDisconnectionOrderExists = false;
            // The final value is false whatever the outcome, which disables
            // PerformBulkConfigCommand until a new file is parsed.
            IsDataValid = false;
        }

        private void OnConfigFileParsingFinished(bool success, string errorMsg)
        {
            // The handler detaches itself so each browse attaches it exactly once.
            _bulkConfigController.ConfigFileParsingFinished -= OnConfigFileParsingFinished;
            IsInProcess = false;
            IsDataValid = success;
            // On failure the status shows the controller's own error text instead of a fixed
            // message.
            OperationStatus = success ? READY_TO_START_PROCESS : errorMsg;
            OrdersCollection.Clear();
            // The controller's order list is copied even after a failed parse, so the view can
            // still list what was read.
            OrdersCollection.AddRange(_bulkConfigController.ConfigOrdersList);
            // For example, a valid parse with one Disconnection order gives true, while a failed
            // parse gives false whatever orders it holds.
            IsAnyDisconnectionOrderExists = IsDataValid && OrdersCollection.Any(
                a => a.SetPriority == SetPrioritys.Disconnection);
        }

        private void BrawseFileDialog()
        {
            // CheckFileExists limits the choice to existing files, and the filter offers only .xml
            // files.
            var fileDialog = new OpenFileDialog { CheckFileExists = true, Filter = BRAWSE_FILE_FILTER };
            var result = fileDialog.ShowDialog();

            // A null result (dialog dismissed) and false are both treated as cancel, which leaves
            // the current file and state untouched.
            if (result.GetValueOrDefault(false) == false)
            {
                return;
            }
            // The busy flag is set before parsing starts, so browse, start and close stay blocked
            // until OnConfigFileParsingFinished clears it.
            IsInProcess = true;
            ConfigurationFile = fileDialog.FileName;
            // The handler is attached before the read starts, so it also catches a parse that
            // completes during the call.
            _bulkConfigController.ConfigFileParsingFinished += OnConfigFileParsingFinished;
            _bulkConfigController.ReadConfigurationFile(ConfigurationFile);
        }
        #endregion Methods

        private void CloseDialogRequest()
        {
            // Closing is refused with a message while parsing or a run is in progress.
            if (IsInProcess)
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(CURRENTLY_IN_PROCESS, FEATURE_NAME, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, false);
                return;
            }
            this.TryClose();
        }
    }
}
