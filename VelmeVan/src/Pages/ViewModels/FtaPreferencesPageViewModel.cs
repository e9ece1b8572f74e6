/*
 * View model for a preferences page: it validates and stores a PIN change and a show-on-startup
 * flag in IRuntimeSettings, starts an external manager program, opens a results folder and shows
 * the about dialog. Its dependencies come from the IoC container in the constructor, and the view
 * drives it through the ICommand properties, which forward to the private methods. SaveChanges
 * runs PIN validation first and only then writes the startup flag and closes. Closing, and
 * Dispose, both go through ClearAllFields, so typed PINs and unsaved toggles are discarded and the
 * field values are rebuilt from settings.
 */
namespace VelmeVan.Pages.ViewModels
{
    #region Using Directives

    using System;
    using System.IO;
    using System.Windows;
    using System.Windows.Input;

    using Caliburn.Micro;

    using LogoFX.Infra;
    using LogoFX.ViewModels;

    using WmuxCommonCS;

    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Fta;

    using System.Diagnostics;
    #endregion

    /// <summary>
    /// Bindable state for the preferences page, raising change notifications on each setter so the
    /// view stays in sync.
    /// </summary>
    public class FtaPreferencesPageViewModel : ObjectViewModel
    {
        #region Private Members
        /// <summary>
        /// Messages assigned to PinCodeError by ChangePinCode, one per failed validation step.
        /// </summary>
        private const string ERROR_NO_OLD_PIN_CODE = "Old PIN code not entered";
        private const string ERROR_NO_NEW_PIN_CODE = "New PIN code not entered";
        private const string ERROR_WRONG_OLD_PIN_CODE = "Old PIN code incorrect";
        private const string ERROR_PIN_CODE_LENTH_INCORRECT = "New PIN code should have 6 digits";
        private const string ERROR_PIN_CODE_NOT_NUMERIC = "PIN code should be numeric";
        private const string ERROR_CONFIRMED_PIN_CODE_INCORRECT = "New PIN code do not match";

        /// <summary>
        /// Taken from the shared data service; ClosePreferences uses it to dismiss this page.
        /// </summary>
        private readonly IFtaScreenManager _screenManager;
        private readonly IRuntimeSettings _settings;

        private string _pinCodeError;
        private bool _isPinCodeErrorVisible;
        private string _newPinCode;
        private string _oldPinCode;
        private string _confirmPinCode;
        private string _managerName;
        /// <summary>
        /// Bare file name without a directory, chosen in InitOemMemebers and launched by
        /// StartManagerAndClose.
        /// </summary>
        private string _managerExecutable;
        private string _displayTextNewPinCode;
        private string _displayTextOldPinCode;
        private string _displayTextConfirmPinCode;
        private bool _showAppOnStartup;

        #endregion

        #region Public Properties

        /// <summary>
        /// Supplies the connection state, application name and about dialog used by the actions
        /// below.
        /// </summary>
        public IFtaSharedDataService SharedData { get; private set; }
        
        public string NewPinCode
        {
            get
            {
                return _newPinCode;
            }
            set
            {
                _newPinCode = value;
                NotifyOfPropertyChange(() => NewPinCode);
            }
        }

        public string OldPinCode
        {
            get
            {
                return _oldPinCode;
            }
            set
            {
                _oldPinCode = value;
                NotifyOfPropertyChange(() => OldPinCode);
            }
        }

        public string ConfirmPinCode
        {
            get
            {
                return _confirmPinCode;
            }
            set
            {
                _confirmPinCode = value;
                NotifyOfPropertyChange(() => ConfirmPinCode);
            }
        }

        public string DisplayTextNewPinCode
        {
            get
            {
                return _displayTextNewPinCode;
            }
            set
            {
                _displayTextNewPinCode = value;
                NotifyOfPropertyChange(() => DisplayTextNewPinCode);
            }
        }

        public string DisplayTextOldPinCode
        {
            get
            {
                return _displayTextOldPinCode;
            }
            set
            {
                _displayTextOldPinCode = value;
                NotifyOfPropertyChange(() => DisplayTextOldPinCode);
            }
        }

        public string DisplayTextConfirmPinCode
        {
            get
            {
                return _displayTextConfirmPinCode;
            }
            set
            {
                _displayTextConfirmPinCode = value;
                NotifyOfPropertyChange(() => DisplayTextConfirmPinCode);
            }
        }
        
        /// <summary>
        /// Any assignment also sets IsPinCodeErrorVisible to true, including the empty string
        /// written by ClearAllFields; nothing in this class sets it back to false.
        /// </summary>
        public string PinCodeError
        {
            get
            {
                return _pinCodeError;
            }
            set
            {
                _pinCodeError = value;
                NotifyOfPropertyChange(() => PinCodeError);
                IsPinCodeErrorVisible = true;
            }
        }

        public bool IsPinCodeErrorVisible
        {
            get
            {
                return _isPinCodeErrorVisible;
            }
            set
            {
                _isPinCodeErrorVisible = value;
                NotifyOfPropertyChange(() => IsPinCodeErrorVisible);
            }
        }

        public IRuntimeSettings Settings
        {
            get
            {
                return _settings;
            }
        }

        public bool ShowAppOnStartup
        {
            get
            {
                return _showAppOnStartup;
            }
            set
            {
                _showAppOnStartup = value;
                NotifyOfPropertyChange(() => ShowAppOnStartup);
            }
        }

        /// <summary>
        /// A null assignment is ignored and keeps the previous name; other values are stored
        /// upper-cased, so "Manager" reads back as "MANAGER".
        /// </summary>
        public string ManagerName
        {
            get
            {
                return _managerName;
            }
            set
            {
                if (value == null)
                {
                    return;
                }

                _managerName = value.ToUpper();
                this.NotifyOfPropertyChange(() => this.ManagerName);
            }
        }

        #endregion

        #region CTOR
        public FtaPreferencesPageViewModel()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            SharedData = IoC.Get<IFtaSharedDataService>();

            _screenManager = IoC.Get<IFtaSharedDataService>().ScreenManager;

            // When the stored setting has no value the checkbox stays at its default of false.
            if (_settings.ShowWinTouchAppOnStartup != null)
            {
                ShowAppOnStartup = (bool)_settings.ShowWinTouchAppOnStartup;
            }

            InitOemMemebers();
        }
        #endregion
        #region Public Actions
        /// <summary>
        /// Clear all input fields
        /// </summary>
        public void ClearAllFields()
        {
            // Wipes typed PINs and their display texts, then reloads ShowAppOnStartup from
            // settings so a toggle that was never saved is dropped.
            NewPinCode = string.Empty;
            OldPinCode = string.Empty;
            ConfirmPinCode = string.Empty;
            PinCodeError = string.Empty;
            DisplayTextNewPinCode = string.Empty;
            DisplayTextOldPinCode = string.Empty;
            DisplayTextConfirmPinCode = string.Empty;

            if (_settings.ShowWinTouchAppOnStartup != null)
            {
                ShowAppOnStartup = (bool)_settings.ShowWinTouchAppOnStartup;
            }
        }

        /// <summary>
        /// Dispose of this instance and do cleanup
        /// </summary>
        public override void Dispose()
        {
            // Fields are cleared before base disposal so no typed PIN outlives the page.
            ClearAllFields();
            base.Dispose();
        }
        #endregion

        #region Commands
        public ICommand CloseWindowCommand
        {
            get
            {
                return ActionCommand.Do(() => ClosePreferences());
            }
        }

        public ICommand StartManagerCommand
        {
            get
            {
                return ActionCommand.Do(() => StartManagerAndClose());
            }
        }

        public ICommand SaveChangesCommand
        {
            get
            {
                return ActionCommand.Do(() => SaveChanges());
            }
        }

        public ICommand AboutCommand
        {
            get
            {
                return ActionCommand.Do(() => ShowAboutDialog());
            }
        }

        public ICommand OpenResultsCommand
        {
            get
            {
                return ActionCommand.Do(() => OpenResults());
            }
        }

        #endregion
        #region Private Methods
        private void InitOemMemebers()
        {
            // The display name is derived from the same constant used below for the executable
            // name.
            ManagerName = GlobalConsts.SeltaVelName.ToUpper();

            // When the OEM name equals "ALU" the product name is launched; otherwise the name with
            // spaces removed is used, so "Selta Vel" would become "SeltaVel.exe".
            if (GlobalConsts.WmuxOEMName.Equals("ALU"))
            {
                _managerExecutable = GlobalConsts.WmuxProductName + ".exe";
            }
            else
            {
                _managerExecutable = GlobalConsts.SeltaVelName.Replace(" ", "") + ".exe";
            }
        }

        /// <summary>
        /// PIN validation runs first; on failure the method returns before the startup flag is
        /// written and before closing, so the page stays open showing PinCodeError.
        /// </summary>
        private void SaveChanges()
        {
            //pin code changes first.
            if (IsPinCodeChanged)
            {
                // Only reached when at least one PIN field has text; with all three empty the PIN
                // is left unchanged.
                var isValid = ChangePinCode();

                if (!isValid)
                {
                    return;
                }
            }

            //Save the state of hte show app on startup
            _settings.ShowWinTouchAppOnStartup = ShowAppOnStartup;
            ClosePreferences();
        }

        /// <summary>
        /// validate and change PIN Code of FTA WINTouch.
        /// </summary>
        /// <returns>If validation is proper, return true.</returns>
        private bool ChangePinCode()
        {
            // Checks run in a fixed order and stop at the first failure, so only one message is
            // shown at a time; the stored PIN is written only after all six pass.
            if (string.IsNullOrEmpty(OldPinCode))
            {
                PinCodeError = ERROR_NO_OLD_PIN_CODE;
                return false;
            }

            if (string.IsNullOrEmpty(NewPinCode))
            {
                PinCodeError = ERROR_NO_NEW_PIN_CODE;
                return false;
            }

            // Case-sensitive, ordinal comparison against the PIN currently held in settings.
            if (!OldPinCode.Equals(Settings.FtaPinCode))
            {
                PinCodeError = ERROR_WRONG_OLD_PIN_CODE;
                return false;
            }

            // Length is checked before the numeric test, so "12a4" reports the length message,
            // while "12a456" reaches TryParse and reports the numeric message.
            if (NewPinCode.Length != 6)
            {
                PinCodeError = ERROR_PIN_CODE_LENTH_INCORRECT;
                return false;
            }

            int pinCodeValue = 0;
            if (!int.TryParse(NewPinCode, out pinCodeValue))
            {
                PinCodeError = ERROR_PIN_CODE_NOT_NUMERIC;
                return false;
            }

            // The confirmation is compared last, so a mismatch is only reported for a new PIN that
            // is already six digits.
            if (!NewPinCode.Equals(ConfirmPinCode))
            {
                PinCodeError = ERROR_CONFIRMED_PIN_CODE_INCORRECT;
                return false;
            }

            _settings.FtaPinCode = NewPinCode;
            
            return true;
        }

        private bool IsPinCodeChanged
        {
            get
            {
                // True if any of the three fields has text, so filling only the confirmation box
                // still triggers validation and yields the missing old PIN message.
                return (!string.IsNullOrEmpty(OldPinCode) || !string.IsNullOrEmpty(NewPinCode) || !string.IsNullOrEmpty(ConfirmPinCode));
            }
        }

        private void StartManagerAndClose()
        {
            try
            {
                // Without a connected device the user gets a popup and nothing is launched.
                if (SharedData.DeviceConnectionState != ConnectionStates.Connected)
                {
                    ShowErrorPopup(string.Format("Unable to open {0}, no device is connected.", ManagerName));
                    return;
                }

                // Produces "-t <ip> -r <read community> -w <write community>", with each value
                // passed through QuoteArgument so spaces or quotes stay within one argument.
                var builder = string.Format("-t {0} -r {1} -w {2}", QuoteArgument(_settings.IpAddress), QuoteArgument(_settings.ReadOnlyCommunity), QuoteArgument(_settings.ReadWriteCommunity));
                Process manager = new Process
                                     {
                                         StartInfo =
                                             {
                                                 FileName = _managerExecutable,
                                                 Arguments = builder,
                                                 UseShellExecute = false,
                                             }
                                     };
                manager.Start();
            }
            catch (Exception ex)
            {
                // Launch failures are only logged; the user sees no popup in this case.
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }

        }

        /// <summary>
        /// Quotes one value using the Windows command-line convention, where backslashes are
        /// literal except before a quote or the closing quote.
        /// </summary>
        private static string QuoteArgument(object value)
        {
            var text = value == null ? string.Empty : value.ToString();
            // Non-empty text with no space, tab or quote is returned unchanged, for example public
            // stays public; null and empty become "" so the argument still occupies its position.
            if (text.Length > 0 && text.IndexOfAny(new[] { ' ', '\t', '"' }) < 0)
            {
                return text;
            }

            // Backslashes before each quote are doubled and the quote escaped, so a"b becomes
            // a\"b.
            var escaped = System.Text.RegularExpressions.Regex.Replace(text, @"(\\*)""", @"$1$1\""");
            // Trailing backslashes are doubled so they do not escape the closing quote; my dir\ is
            // returned as "my dir\\".
            escaped = System.Text.RegularExpressions.Regex.Replace(escaped, @"(\\+)$", @"$1$1");
            return "\"" + escaped + "\"";
        }

        /// <summary>
        /// Clears the fields before handing off to the screen manager, so a reopened page starts
        /// empty.
        /// </summary>
        private void ClosePreferences()
        {
            ClearAllFields();
            _screenManager.ClosePreferences();
        }

        private void ShowErrorPopup(string errorText)
        {
            // The shared application name is used as the feature name shown in the dialog.
            var messageBox = new FtaMessageBoxViewModel() { ErrorMessage = errorText, IsErrorNotification = true, FeatureName = SharedData.ApplicationName };
            IoC.Get<IWindowManager>().ShowDialog(messageBox);
        }

        private void ShowAboutDialog()
        {
            SharedData.ShowAppAbout();
        }

        private void OpenResults()
        {
            // The results folder is the WINTouch subfolder of the user's documents folder.
            var ceBoxResultsPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GlobalResource.WINTouch);

            // Explorer is launched with the folder path as its argument, in a maximized window.
            Process results = new Process
            {
                StartInfo =
                    {
                        UseShellExecute = true,
                        FileName = "explorer.exe",
                        Arguments = ceBoxResultsPath,
                        WindowStyle = ProcessWindowStyle.Maximized,
                        CreateNoWindow = true
                    }
            };

            results.Start();
        }
        #endregion
    }
}
