/*
 * Edits the application's runtime settings in a Preferences dialog, working on local copies of the
 * three to-file flags, a clone of the map background and the cached trap credentials. OnActivate
 * opens an edit on the shared IRuntimeSettings and loads the local copies. Every local change
 * recomputes IsLocalDirty against the settings. OK and Apply write the copies back with
 * PutLocalSettings and commit with EndEdit; Apply then begins a new edit so the dialog stays open.
 * Cancel rolls the settings back with CancelEdit and reloads the copies. File paths, timings and
 * IP display are written straight to the settings object, so they are part of the same edit.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Caliburn.Micro;
using LogoFX.Infra;
using Telerik.Windows.Controls.DataVisualization.Common;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using MessageBoxImage = System.Windows.MessageBoxImage;
using MessageBoxResult = System.Windows.MessageBoxResult;
using MessageBoxButton = System.Windows.MessageBoxButton;
using SaveFileDialog = Microsoft.Win32.SaveFileDialog;
using OpenFileDialog = Microsoft.Win32.OpenFileDialog;



namespace PelveTro.Dialogs.ViewModels
{
    public class PreferencesScreenViewModel : Screen, ISuppressNotify
    {
        #region Fields

        /// <summary>
        /// Shared settings instance taken from IoC in the constructor. Most properties below read
        /// or write it directly, so it must be set before any of them is used.
        /// </summary>
        private IRuntimeSettings _runtimeSettings;
        /// <summary>
        /// Lazily filled cache of brushes for the Colors property; null until first read.
        /// </summary>
        private IList<SolidColorBrush> _colors;
        private readonly List<MapProviderType> _mapProviderTypes =
            new List<MapProviderType>
            {
                MapProviderType.Online
                ,
                MapProviderType.Internal
            };

        private readonly IList<string> _ipv6Formats = new List<string> {"Compressed", "Expanded"};
        private string _helpId;
        private string _trapUser;
        private string _trapPassword;
        private GlobalConsts.PreferredIpDisplay _preferredIpDisplay;
        /// <summary>
        /// Local copy of the settings' LogToFile. It is pushed back only by PutLocalSettings, so
        /// until then it can differ from the settings and make the dialog dirty.
        /// </summary>
        private bool m_logToFile;
        private bool _monitorToFile;
        private bool _utilizationToFile;
        /// <summary>
        /// Local clone of the settings' map background, edited by the dialog. Kept separate so map
        /// edits are not seen by the settings until PutLocalSettings stores a fresh clone.
        /// </summary>
        private IMapBackgroundProvider _mapBackgroundProvider;
        /// <summary>
        /// True while any local copy differs from RuntimeSettings, as computed by
        /// UpdateDirtyProperty. Together with RuntimeSettings.IsDirty it gates OK and Apply.
        /// </summary>
        private bool _isLocalDirty;
        /// <summary>
        /// Set and cleared only by SuppressNotifyHelper.
        /// </summary>
        private bool _suppressNotify;
        #endregion
        #region Properties

        public IRuntimeSettings RuntimeSettings
        {
            get { return _runtimeSettings; }
            set
            {
                _runtimeSettings = value;
                NotifyOfPropertyChange(() => RuntimeSettings);            
            }
        }

        public IList<SolidColorBrush> Colors
        {
            get
            {
                if (null == _colors)
                {
                    // Reflects every public static property of Brushes and keeps the values that
                    // are SolidColorBrush instances. The list is built once and reused on every
                    // later read.
                    _colors = (from propInfo in typeof (Brushes).GetProperties(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public)
                        select propInfo).Select(a => a.GetValue(null, null)).OfType<SolidColorBrush>().ToList();
                    
                }
                return _colors;
            }
        }

        // Visual Value is in secondes , set value is ms
        public int MonitorFilePeriod
        {
            // Integer division truncates, so a stored 1500 ms shows as 1 second. Writing 5 stores
            // 5000 ms.
            get { return RuntimeSettings.MonitorFilePeriod / 1000; }
            set { RuntimeSettings.MonitorFilePeriod = value * 1000; }
        }

        // Visual Value is in secondes , set value is ms
        public int MonitorInterval
        {
            get { return RuntimeSettings.MonitorInterval / 1000; }
            set { RuntimeSettings.MonitorInterval = value * 1000; }
        }

        // Visual Value is in secondes , set value is ms
        public int Timeout
        {
            get { return RuntimeSettings.Timeout / 1000; }
            set
            {
                RuntimeSettings.Timeout = value * 1000;
                NotifyOfPropertyChange(() => Timeout);
            }
        }

        public IList<CultureInfo> Cultures { get; set; }

        public bool LogToFile
        {
            get { return m_logToFile; }
            set
            {
                // Equal values return early, so re-setting the same flag neither runs the hook nor
                // raises PropertyChanged.
                if (m_logToFile == value)
                {
                    return;
                }

                var oldValue = m_logToFile;
                m_logToFile = value;
                OnLogToFileChangedOverride(value, oldValue);
                this.NotifyOfPropertyChange("LogToFile");
            }
        }

        protected virtual void OnLogToFileChangedOverride(bool newValue, bool oldValue)
        {
            // IsNotifying is the Caliburn PropertyChangedBase switch. While it is off, the flag
            // changes without recomputing dirty.
            if (IsNotifying)
            {
                // Each toggle recomputes dirty across all local values, so turning one flag back
                // does not clear dirty while another still differs.
                IsLocalDirty = UpdateDirtyProperty();
            }
        }

        public bool MonitorToFile
        {
            get { return _monitorToFile; }
            set
            {
                if (_monitorToFile == value)
                {
                    return;
                }

                _monitorToFile = value;
                OnMonitorToFileChangedOverride();
                this.NotifyOfPropertyChange("MonitorToFile");
            }
        }

        protected virtual void OnMonitorToFileChangedOverride()
        {
           if (IsNotifying) 
           {
               IsLocalDirty = UpdateDirtyProperty(); 
           }
        }

        public bool UtilizationToFile
        {
            get { return _utilizationToFile; }
            set
            {
                if (_utilizationToFile == value)
                {
                    return;
                }

                _utilizationToFile = value;
                OnUtilizationToFileChangedOverride();
                this.NotifyOfPropertyChange("UtilizationToFile");
            }
        }

        protected virtual void OnUtilizationToFileChangedOverride()
        {
          if (IsNotifying)
          {
              IsLocalDirty = UpdateDirtyProperty();
          }
        }

        public string HelpID
        {
            get { return _helpId; }
            private set { _helpId = value; }
        }

        public IMapBackgroundProvider MapBackgroundStorage
        {
            get
            {
                // Creates a default provider on first read if none was loaded yet, so the getter
                // never returns null. GetLocalSettings replaces it with a clone of the settings'
                // value.
                return _mapBackgroundProvider ??
                       (_mapBackgroundProvider = new MapBackgroundProvider
                       {
                           IsMapProvider = true,
                           MapBackgroundPath = "Default.png"
                       });
            }
            private set 
            {
                _mapBackgroundProvider = value;
                NotifyOfPropertyChange(() => MapBackgroundStorage);
            }
        }
        public List<MapProviderType> MapProviderTypes
        {
            get { return _mapProviderTypes; }
        }

        public bool IsMapPreferencesVisible
        {
            get { return true; }
        }

        public bool UtilizationVisibility
        {
            get 
            {
                var dataLayer = IoC.Get<IDataAccess>().DataLayer;
                // True only when the data layer is a sector whose base station's support object
                // reports dynamic bandwidth allocation. Any other data layer hides utilization
                // options.
                return dataLayer is ISector && ((ISupportMp)((ISector)dataLayer).Bts.Support).DynamicBandwidthAllocation; 
            }
        }

        public bool GenerateKMZVisibility
        {
            get
            {
                var dataLayer = IoC.Get<IDataAccess>().DataLayer;
                // Hides KMZ generation whenever the data layer is the sync kind.
                return !(dataLayer is WmuxDALIntefaces.Interfaces.ISyncDataLayer);
            }
        }

        public bool RssBalanceIndicationVisibility
        {
            get
            {
                // Hidden for one specific OEM name and shown for every other.
                if(GlobalConsts.WmuxOEMName.Equals("Lanvoro"))
                    return false;
                return true;
            }
        }
        public IList<string> IPv6Formats
        {
            get { return _ipv6Formats; }
        }

        public GlobalConsts.PreferredIpDisplay PreferredIpDisplay
        {
            get { return _preferredIpDisplay; }
            set
            {
                // Writes the same value into both the field and the settings, so the choice joins
                // the current edit.
                RuntimeSettings.PreferredIpDisplay = _preferredIpDisplay = value;
                NotifyOfPropertyChange(()=>PreferredIpDisplay);
            }
        }
        
        public string FileTransferLimitations
        {
            get
            {
                // The device named in the message is chosen by the company constant.
                var supportedDevice = GlobalConsts.WmuxCompany.Equals("WBB") ? "HSU-P/A" : "SU-Air/Pro";
                return string.Format("HTTP/S protocol is applicable only for {0} in Direct mode", supportedDevice);
            }
        }
        #endregion
        #region Ctor

        public PreferencesScreenViewModel()
        {
            RuntimeSettings = IoC.Get<IRuntimeSettings>();
            // Copies the stored choice into the backing field through the setter, which also
            // writes it back to the settings.
            PreferredIpDisplay = RuntimeSettings.PreferredIpDisplay;
            // Starts on the first tab's help id, matching index 0 in
            // TabControlSelectionChangedCommand.
            _helpId = GetType() + "Monitor";
            LoadSupportedLanguages();
        }

        private void MapBackgroundStorage_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Recomputes dirty across all local values, so editing the clone marks the dialog
            // dirty and turning the map back does not clear dirty while a log flag still differs.
            IsLocalDirty = UpdateDirtyProperty();
        }
        #endregion
        #region  Commands

        public ICommand OkCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=>
                    {
                        // Writes back only when the settings or the local copies changed.
                        // Otherwise the dialog closes without committing.
                        if(RuntimeSettings.IsDirty||IsLocalDirty)
                        {
                            PutLocalSettings();
                            RuntimeSettings.EndEdit();
                        }
                        TryClose();
                    } );
            }
        }
        public ICommand CancelCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=>
                    {
                        // Rolls the settings back first, so GetLocalSettings then reloads the
                        // local copies from the restored values.
                        RuntimeSettings.CancelEdit();
                        GetLocalSettings();
                        // GetLocalSettings has just subscribed the handler to a newly cloned
                        // provider. This removes it from that new clone.
                        MapBackgroundStorage.PropertyChanged -= MapBackgroundStorage_PropertyChanged;
                        TryClose();
                    } );
            }
        }

        public ICommand ApplyCommand
        {
            get
            {
                // Enabled only while something is dirty. Because each read creates a new command,
                // the condition is evaluated on the command instance the view holds.
                return
                    ActionCommand.When(() => RuntimeSettings.IsDirty || IsLocalDirty)
                        .Do(() => 
                        {
                            PutLocalSettings();
                            RuntimeSettings.EndEdit();
                            // Reopens an edit after committing, so later changes in the still-open
                            // dialog can again be committed or cancelled.
                            RuntimeSettings.BeginEdit();
                        });
            }
        }

        public ICommand MonitorFileCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=> SetFile("Monitor") );
            }
        }

        public ICommand LogFileCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=> SetFile("Log") );
            }
        }

        public ICommand UtilizationFileCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=> SetFile("Utilization") );
            }
        }
        public ICommand ResetSettingsCommand
        {
            get
            {
                return
                    ActionCommand.Do(ResetSettings);
            }
        }
        public ICommand RestoreAlertsCommand
        {
            get
            {
                return
                    ActionCommand.Do(RestoreAlerts);
            }
        }
        public ICommand ChangePasswordCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=>  IoC.Get<IWindowManager>().ShowDialog(new ChangeUserPasswordViewModel(_runtimeSettings.UserType)) );
            }
        }

        public void TabControlSelectionChangedCommand(SelectionChangedEventArgs e)
        {
            // SelectionChanged is a routed event that also bubbles up from other selectors inside
            // the tabs, so only events raised by a TabControl change the help id.
            if (e.Source is TabControl)
            {
                // Only tab indexes 0 to 2 map to a help id. Any other index keeps the previous
                // value.
                switch ((e.Source as TabControl).SelectedIndex)
                {
                    case 0:
                        HelpID = GetType() + "Monitor";
                        break;
                    case 1:
                        HelpID = GetType() + "Events";
                        break;
                    case 2:
                        HelpID = GetType() + "Advanced";
                        break;
                }
            }
        }

        public ICommand MapBgFileCommand
        {
            get
            {
                return
                    ActionCommand.Do(()=>
                    {
                        var openFileDialog = new OpenFileDialog
                        {
                            Title = "Insert an Image",
                            Filter = "Image files(*.jpg, *.png)|*.jpg; *.png",
                            InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                            CheckFileExists = true,
                        };

                        var dialogResult = openFileDialog.ShowDialog();
                        const bool expectedResult = true;
                        // ShowDialog returns a nullable bool. A cancelled or closed dialog yields
                        // false or null, and the path is left unchanged.
                        if (dialogResult == expectedResult)
                        {
                            // The extension check ignores case, so a file ending in ".JPG"
                            // is accepted.
                            if (!openFileDialog.FileName.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) &&
                                !openFileDialog.FileName.EndsWith(".png", StringComparison.OrdinalIgnoreCase))
                            {
                                // A file with any other extension replaces the path with a fixed
                                // placeholder text instead of the chosen name.
                                MapBackgroundStorage.MapBackgroundPath = "Default Image";
                                return;
                            }
                            MapBackgroundStorage.MapBackgroundPath = openFileDialog.FileName;
                        }
                    });
            }
        }

        public ICommand GenerateKmzCommand
        {
            get
            {
                return
                    ActionCommand.Do( () => IoC.Get<IWindowManager>().ShowDialog(new GenerateKmzFileDialogViewModel()) );
            }
        }

        public ICommand SelectColumnsCommand
        {
            get
            {
                return
                    ActionCommand.Do( () => IoC.Get<IWindowManager>().ShowDialog(new SelectGridColumnsViewModel(false)) );
            }
        }

        #endregion
        #region Methods

        /// <summary>
        /// Returns false only when the file exists and the user answers No. A missing file, or a
        /// Yes answer, returns true without further prompting.
        /// </summary>
        private bool IsOverwriteFile(string sFileName)
        {
            if (File.Exists(sFileName) &&
                MessageBoxViewModel.Show("File Name already exists!" + Environment.NewLine +
                                         "Would you like to overwrite it?", DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Warning) ==
                MessageBoxResult.No)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Shared by the three file commands. The key chooses the default file name and which
        /// settings path receives the chosen file. For an unrecognised key, the dialog still opens
        /// with an empty name, but the result is discarded.
        /// </summary>
        private void SetFile(string propertyName)
        {
            var saveFileDialog = new SaveFileDialog();
            var fileName = string.Empty;
            switch (propertyName)
            {
                case "Monitor":
                    // The dialog's own overwrite prompt stays on only when this output is already
                    // enabled in the settings.
                    if (!RuntimeSettings.MonitorToFile)
                    {
                        saveFileDialog.OverwritePrompt = false;
                    }
                    fileName = "Monitor.txt";
                    break;
                case "Log":
                    if (!RuntimeSettings.LogToFile)
                    {
                        saveFileDialog.OverwritePrompt = false;
                    }
                    fileName = "EventsLog.txt";
                    break;
                case "Utilization":
                    if (!RuntimeSettings.UtilizationToFile)
                    {
                        saveFileDialog.OverwritePrompt = false;
                    }
                    fileName = "Utilization.txt";
                    break;
            }
            saveFileDialog.Title = GlobalResource.frmOptionsMsg_SelectFile;
            saveFileDialog.Filter = "Text File|*.txt|RichTextFormat|*.rtf";
            saveFileDialog.FileName = fileName;
            var dialogResult = saveFileDialog.ShowDialog();
            const bool expectedResult = true;
            if(dialogResult == expectedResult)
            {
                // The chosen path goes straight into the settings, not into a local copy, so
                // Cancel's CancelEdit reverts it.
                var filePath = saveFileDialog.FileName;
                switch (propertyName)
                {
                    case "Monitor":
                        RuntimeSettings.MonitorFilePath = filePath;
                        break;
                    case "Log":
                        RuntimeSettings.LogFilePath = filePath;
                        break;
                    case "Utilization":
                        RuntimeSettings.UtilizationFilePath = filePath;
                        break;
                }
            }
        }
        /// <summary>
        /// Pushes the local copies into the settings before EndEdit. The map is stored as a new
        /// clone so the dialog's copy stays independent of it.
        /// </summary>
        private void PutLocalSettings()
        {
            RuntimeSettings.LogToFile = LogToFile;
            RuntimeSettings.MonitorToFile = MonitorToFile;
            RuntimeSettings.UtilizationToFile = UtilizationToFile;
            RuntimeSettings.MapBackgroundStorage = MapBackgroundStorage.Clone();
            // Compares the credentials cached by GetLocalSettings with the current ones, so
            // GetLocalSettings must have run first to set the cache. The trap service is updated
            // only if either value changed.
            if (!_trapUser.Equals(RuntimeSettings.TrapUser) || !_trapPassword.Equals(RuntimeSettings.TrapPassword))
            {
                try
                {
                    IoC.Get<IDataAccess>().MpTrapCatcherManager.UpdateTrapService(RuntimeSettings.TrapUser,
                        RuntimeSettings.TrapPassword, RuntimeSettings.GetAuthProtocol(RuntimeSettings.AuthenticationMode),
                        GlobalMethods.GetPrivacyModeAsString(RuntimeSettings.PrivacyMode));

                }
                catch (Exception e)
                {
                    Trace.WriteLine(e.Message + Environment.NewLine + e.StackTrace);
                    // A failed update is only logged. The cache below is still refreshed, so the
                    // same change is not retried on the next Apply.
                    ErrorLogger.addToLog("failed to update NMS Trap service parameters", "Preferences");
                }
                _trapUser = RuntimeSettings.TrapUser;
                _trapPassword = RuntimeSettings.TrapPassword;
            }
            // After the flags and map are copied over, this recomputes dirty against the
            // just-written values.
            IsLocalDirty = UpdateDirtyProperty();

        }
        private void GetLocalSettings()
        {
            LogToFile = RuntimeSettings.LogToFile;
            MonitorToFile = RuntimeSettings.MonitorToFile;
            UtilizationToFile = RuntimeSettings.UtilizationToFile;
            // Each call makes a fresh clone and subscribes to it, so edits to the clone recompute
            // dirty through MapBackgroundStorage_PropertyChanged.
            MapBackgroundStorage = RuntimeSettings.MapBackgroundStorage.Clone();
            MapBackgroundStorage.PropertyChanged += MapBackgroundStorage_PropertyChanged;
            _trapUser = RuntimeSettings.TrapUser;
            _trapPassword = RuntimeSettings.TrapPassword;
        }
        public bool IsLocalDirty
        {
            get { return _isLocalDirty; }
            set
            {
                // Raises PropertyChanged and calls the hook only on an actual change of value.
                if (_isLocalDirty == value)
                {
                    return;
                }
                bool oldValue = _isLocalDirty;
                _isLocalDirty = value;
                OnIsLocalDirtyChangedOverride(value, oldValue);
                NotifyOfPropertyChange("IsLocalDirty");                
            }
        }
        private bool UpdateDirtyProperty() 
        {
            // Dirty when the settings' map is not Equal to the local clone, or when any of the
            // three to-file flags differs from its local copy.
            return !RuntimeSettings.MapBackgroundStorage.Equals(MapBackgroundStorage) ||
                RuntimeSettings.MonitorToFile != _monitorToFile
                || RuntimeSettings.LogToFile != m_logToFile
                || RuntimeSettings.UtilizationToFile != _utilizationToFile;
        }

        protected virtual void OnIsLocalDirtyChangedOverride(bool newValue, bool oldValue)
        {
        }

        private void LoadSupportedLanguages()
        {
            try
            {
                // The default culture always comes first, followed by the supported neutral
                // cultures. If loading throws, the error is logged and Cultures keeps its previous
                // value.
                var cultures = new List<CultureInfo> {GlobalConsts.DefaultCulture};
                cultures.AddRange(UiHelper.GetSupportedCulturesList(CultureTypes.NeutralCultures));

                Cultures = cultures;
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

        //Validations for Monitor Check-box
        public void MonitorCheckedCommand()
        {
            // Sets the flag to true only if the existing file may be overwritten. The flag is
            // never cleared here, so answering No leaves it unchanged.
            if (IsOverwriteFile(RuntimeSettings.MonitorFilePath))
            {
                MonitorToFile = true;
            }
        }
        //Validations for EventLog Check-box
        public void EventLogCheckedCommand()
        {
            if (IsOverwriteFile(RuntimeSettings.LogFilePath))
            {
                LogToFile = true;
            }
        }
        public void UtilizationCheckedCommand()
        {
            if (IsOverwriteFile(RuntimeSettings.UtilizationFilePath))
            {
                UtilizationToFile = true;
            }
        }
        
        private void ResetSettings()
        {
            // Asks for confirmation and resets the trap colors only on Yes. Any other answer does
            // nothing.
            if (MessageBoxViewModel.Show(GlobalResource.frmOptionsMsg_IfResetColors, DisplayName,
                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                RuntimeSettings.ResetTrapColors();
            }
        }

        private void RestoreAlerts()
        {
            if (MessageBoxViewModel.Show(GlobalResource.frmOptionsMsg_IfResetAlerts, DisplayName,
                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                // Clears the saved messages only after a Yes answer.
                RuntimeSettings.SavedMessages.Clear();
            }
        }

        protected override void OnActivate()
        {
            DisplayName = "Preferences";
            // Opens the edit that OK, Apply and Cancel later commit or roll back, before the local
            // copies are read.
            RuntimeSettings.BeginEdit();
            // The flag is set only for the scope of this block. The trace below runs after the
            // helper has been disposed.
            using (SuppressNotify)
            {
                GetLocalSettings();
            }
            Trace.WriteLine("PreferencesScreenViewModel activated: suppressNotify is set to: " +
                            _suppressNotify);
            base.OnActivate();
        }
        #region Supress notify
        /// <summary>
        /// Each read creates a new helper, which sets the flag at once. Disposing it clears the
        /// flag.
        /// </summary>
        public IDisposable SuppressNotify { get { return new SuppressNotifyHelper(this); } }
        /// <summary>
        /// Not reference-counted: disposing any helper clears the flag, even if another helper is
        /// still alive.
        /// </summary>
        private class SuppressNotifyHelper : IDisposable
        {
            private readonly PreferencesScreenViewModel _source;
            public SuppressNotifyHelper(PreferencesScreenViewModel source)
            {
                _source = source;
                source._suppressNotify = true;
            }

            public void Dispose()
            {
                _source._suppressNotify = false;
            }
        }
        #endregion
        #endregion 
    }
}
