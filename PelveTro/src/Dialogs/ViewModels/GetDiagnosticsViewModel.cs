/*
 * Dialog that collects diagnostic data through the data layer's diagnostic manager and writes it
 * to a text file the user chooses. The constructor takes the manager from IoC and subscribes to
 * its PropertyChanged, relayed as IsBusy, and to its OnDispose event. OnViewLoaded asks the
 * manager to create the diagnostic data, and DiagnosticsCallback fills the item lists and the
 * monitor view model from the response. Run starts collection after checking whether the file in
 * RuntimeSettings.DiagnosticsFilePath already exists; Stop and Cancel abort it. Deactivation
 * clears the lists and detaches from the manager. When the data layer is a sector, a CPE device
 * list is also shown, and its selection can be checked or unchecked all at once.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;
    using System.Windows.Threading;

    using Caliburn.Micro;

    using LogoFX.Async;
    using LogoFX.Infra;

    using Microsoft.Win32;
    using LogoFX.ViewModels;
    using WmuxDALIntefaces;
    using WmuxCommonCS;
    using BraveRo.Dialogs.ViewModels;

    public class GetDiagnosticsViewModel : Screen, IHaveHelpId
    {
        protected const string REPORT_FILE_EXTENSION = "txt";

        protected const string REPORT_FILTER= "Text file (Tab delimited) (*.txt)|*.txt";
        
        protected const string FILE_ALREADY_EXISTS = "File name already exists!";

        protected const string WOULD_LIKE_TO_OVERWRIDE = "Would you like to overwrite it?";

        #region Variables

        private IList<IDiagnosticItem> _diagnosticItems;

        private IList<IDiagnosticDevice> _cpesDeviceItems;

        private DiagnosticMonitorDataViewModel m_diagnosticMonitorData;
        
        private IDiagnosticData m_returnValues;

        private IRuntimeSettings m_runtimeSettings;

        private readonly IDiagnosticManager m_diagnosticManager;

        /// <summary>
        /// Kept in a field so Dispose can remove the very same delegate instance; a new lambda
        /// there would not unsubscribe.
        /// </summary>
        private readonly PropertyChangedEventHandler m_diagnosticManagerPropertyChangedHandler;

        private bool m_isSector;

        #endregion

        #region Properties

        public IList<IDiagnosticItem> DiagnosticItems
        {
            get
            {
                return _diagnosticItems;
            }

            set
            {
                _diagnosticItems = value;
                NotifyOfPropertyChange(() => DiagnosticItems);
            }
        }

        public DiagnosticMonitorDataViewModel DiagnosticMonitorData
        {
            get
            {
                return m_diagnosticMonitorData;
            }

            set
            {
                if (m_diagnosticMonitorData == value)
                {
                    return;
                }
                m_diagnosticMonitorData = value;
                NotifyOfPropertyChange(() => DiagnosticMonitorData);
            }
        }

        public IList<IDiagnosticDevice> CpesDiagnosticItems
        {
            get
            {
                return _cpesDeviceItems;
            }

            set
            {
                // Keeps only entries whose Device is an ICpe and stores them as a new list.
                _cpesDeviceItems = value.Where(a => a.Device is ICpe).ToList();
                NotifyOfPropertyChange(() => CpesDiagnosticItems);
            }
        }

        public IRuntimeSettings RuntimeSettings
        {
            get
            {
                return m_runtimeSettings;
            }

            set
            {
                m_runtimeSettings = value;
                NotifyOfPropertyChange(() => RuntimeSettings);
            }
        }

        public bool IsSector
        {
            get
            {
                return m_isSector;
            }
            
            set
            {
                m_isSector = value;
                NotifyOfPropertyChange(() => IsSector);
            }
        }

        #endregion
        
        #region IProgressIndicator
        public bool IsBusy
        {
            get
            {
                // Computed from the manager on every read and has no setter; the constructor's
                // handler raises it whenever the manager changes.
                return m_diagnosticManager != null && m_diagnosticManager.IsCollectDataInProcess;
            }
        }

        /// <summary>
        /// Setting this raises no notification by itself; StopCollectProcess and CollectData raise
        /// it explicitly.
        /// </summary>
        public string BusyText
        {
            get;
            set;
        }

        #endregion

        #region CTOR
        public GetDiagnosticsViewModel()
        {
            m_diagnosticManager = IoC.Get<IDataAccess>().DataLayer.DiagnosticMngr;
            // Any property change on the manager, whatever its name, is re-raised as an IsBusy
            // change.
            m_diagnosticManagerPropertyChangedHandler = (a, b) => NotifyOfPropertyChange(() => IsBusy);
            m_diagnosticManager.PropertyChanged += m_diagnosticManagerPropertyChangedHandler;
            // When the manager is disposed, the dialog tells the user the device is unreachable
            // and closes.
            m_diagnosticManager.OnDispose += OnDisposeHandler;
            RuntimeSettings = IoC.Get<IRuntimeSettings>();
        }
        #endregion

        #region Public Commands

        public ICommand RunCommand
        {
            get
            {
                // Run is enabled only while the manager reports at least one selected item.
                return ActionCommand.When(() => m_diagnosticManager.AtLeastOneSelected).Do(CollectData);
            }
        }

        public ICommand StopCommand
        {
            get
            {
                return ActionCommand.Do(StopCollectProcess);
            }
        }

        public ICommand OutputFileCommand
        {
            get
            {
                return ActionCommand.Do(() => SetFile("Output"));
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CloseWindowByUser);
            }
        }

        public ICommand CheckAllCommand
        {
            get
            {
                return ActionCommand.Do(() => UpdateSelection(true));
            }
        }

        public ICommand UncheckAllCommand
        {
            get
            {
                return ActionCommand.Do(() => UpdateSelection(false));
            }
        }
        #endregion

        #region Overrided

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            DisplayName = "Get Diagnostics";
            // IsSector is set before the data is requested, so DiagnosticsCallback can decide
            // whether to fill the CPE list.
            IsSector = IoC.Get<IDataAccess>().DataLayer is ISector;
            
            m_diagnosticManager.CreateDiagnosticData(DiagnosticsCallback);
            // Set without a notification; CollectData raises one when Run is pressed.
            BusyText = "Collecting Data...";
        }

        #endregion
        
        #region Overrided

        protected override void OnDeactivate(bool close)
        {
            // Runs on every deactivation, not only on close, clearing the lists and detaching the
            // manager handlers.
            Dispose();
            base.OnDeactivate(close);
        }

        #endregion
        
        #region Event Handling

        private void OnDisposeHandler(object sender, EventArgs e)
        {
            CloseWindow();
        }

        #endregion

        private void CloseWindow()
        {
            // The message box and TryClose run through Dispatch.OnUiThread, so they happen on the
            // UI thread whichever thread raised OnDispose.
            Dispatch.OnUiThread(() =>
                {
                    MessageBoxViewModel.Show(
                        GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed,
                        DisplayName,
                        MessageBoxButton.OK);
                    TryClose();
                });
            
        }

        private void CloseWindowByUser()
        {
            // Confirmation is asked only while a collection runs, and any answer other than Yes
            // keeps the dialog open; otherwise the stop request is sent even if nothing is
            // running, then the dialog closes.
            if (m_diagnosticManager.IsCollectDataInProcess &&
                MessageBoxViewModel.Show(
                    "Get Diagnostics - currently in process." + Environment.NewLine + "Do you want to abort the process and close the window?", 
                    DisplayName, 
                    MessageBoxButton.YesNo) != MessageBoxResult.Yes)
            {
                return;
            }

            StopCollectProcess();
            TryClose();
        }

        private void StopCollectProcess()
        {
            BusyText = "Aborting the process...";
            NotifyOfPropertyChange(() => BusyText);
            m_diagnosticManager.StopCollectData();
        }

        private void CollectData()
        {
            // A second Run while a collection is in progress is ignored.
            if (IsBusy)
            {
                return;
            }
            BusyText = "Collecting Data...";
            NotifyOfPropertyChange(() => BusyText);
            // Only an explicit No cancels; Yes lets the manager overwrite the existing file.
            // BusyText has already changed by this point, even if the user cancels.
            if (File.Exists(RuntimeSettings.DiagnosticsFilePath) &&
                MessageBoxViewModel.Show(FILE_ALREADY_EXISTS + Environment.NewLine + WOULD_LIKE_TO_OVERWRIDE, DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Exclamation) == MessageBoxResult.No)
            {
                return;
            }

            m_diagnosticManager.StartCollectData();
        }

        private void DiagnosticsCallback(AsyncResponceEventArgs<IDiagnosticData> e)
        {
            // DiagnosticItems points at the response's own list, and the monitor view model is
            // built over that same list.
            m_returnValues = e.Responce;
            DiagnosticItems = m_returnValues.DiagnosticItems;
            DiagnosticMonitorData = new DiagnosticMonitorDataViewModel(DiagnosticItems);

            if (IsSector)
            {
                // Outside a sector the CPE list is left as it was, which is null when it was never
                // set.
                CpesDiagnosticItems = m_returnValues.DiagnosticCpes;
            }
        }

        private void SetFile(string propertyName)
        {
            // The dialog's own overwrite prompt is off because CollectData asks about an existing
            // file when Run is pressed.
            var saveFileDialog = new SaveFileDialog
            {
                FileName = "Diagnostics Information.txt",
                Title = DisplayName,
                CheckFileExists = false,
                Filter = REPORT_FILTER,
                DefaultExt = REPORT_FILE_EXTENSION,
                AddExtension = true,
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                RestoreDirectory = true, 
                OverwritePrompt=false
            };

            bool? dialogResult = saveFileDialog.ShowDialog();
            if (dialogResult != true)
            {
                return;
            }

            string fileName = saveFileDialog.FileName;
            // Only the "Output" key stores the chosen path; any other name discards the choice.
            if (propertyName == "Output")
            {
                RuntimeSettings.DiagnosticsFilePath = fileName;
            }
        }

        private void UpdateSelection(bool isCheck)
        {
            // Sets IsSelected to the same value on every CPE entry in the filtered list.
            CpesDiagnosticItems.ForEach(a => a.IsSelected = isCheck);
        }

        #region Dispose/destructors

        private void Dispose()
        {
            // _diagnosticItems is the response's list object, so clearing it empties that list
            // too; _cpesDeviceItems is the setter's own copy.
            if (_diagnosticItems != null)
            {
                _diagnosticItems.Clear();
            }

            if (m_diagnosticMonitorData != null)
            {
                m_diagnosticMonitorData.Dispose();
            }

            if (_cpesDeviceItems != null)
            {
                _cpesDeviceItems.Clear();
            }

            if (m_diagnosticManager != null)
            {
                m_diagnosticManager.PropertyChanged -= m_diagnosticManagerPropertyChangedHandler;
                m_diagnosticManager.OnDispose -= OnDisposeHandler;
            }
        }

        #endregion
        
        #region Implementation of IHaveHelpId

        public string HelpID
        {
            get
            {
                string deviceType = string.Empty;
                if (IsSector)
                {
                    deviceType = "Hbs";
                }
                // Concatenation gives the type's full name, with "Hbs" appended in a sector, e.g.
                // "PelveTro.Dialogs.ViewModels.GetDiagnosticsViewModelHbs".
                return GetType() + deviceType;
            }
        }
        #endregion
    }
}
