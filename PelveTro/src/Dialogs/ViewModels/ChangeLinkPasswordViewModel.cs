using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Dialog that changes a radio link password, starting from either the current password or a
    /// recovery string taken from the forgotten-password dialog. Validation stays silent until OK
    /// is first pressed.
    /// </summary>
    internal class ChangeLinkPasswordViewModel : Screen, IDataErrorInfo
    {
        #region Data Members
        // General
        private string m_currentPassword;
        private IDevice m_device;
        /// <summary>
        /// Filled only as a side effect of CheckCurrentLinkPassword succeeding; SetLinkPassword
        /// refuses to send while this is still empty.
        /// </summary>
        private string m_encryptedCurrentLinkPassword = string.Empty;      // For both current and alternative link password from forgotten link password screen
        private string m_passwordNew;
        private string m_passwordConfirm;
        /// <summary>
        /// Once set, it is never cleared, so for the rest of this dialog the current-password field
        /// must hold a 32-character recovery string.
        /// </summary>
        private bool m_externalMode; // true when workin with alternative link password from forgotten link password screen

        // Link Password validations
        private bool m_resyncRequired;
        /// <summary>
        /// Length the recovery string must have exactly when the dialog is in external mode; no
        /// other rule is applied to it.
        /// </summary>
        private const int LEGAL_ALTERNATIVE_LP_LENGTH = 32;
        /// <summary>
        /// PERIOD_DELIMETER signs the beginning of the site id. 
        /// In the WWOTA the first attempt to change link password will fail because the LP has period in it.
        /// Prevent from site owner to set the site id as link password or part of the LP - part of the precaution actions.
        /// </summary>
        private const string PERIOD_DELIMETER = ".";
        private const int MAX_SITE_NAME_LENGTH = 15;

        #endregion Data Members

        #region Constructor

        public ChangeLinkPasswordViewModel(IDevice device)
        {
            m_device = device;
            ChangePasswordView = "Change Link Password";
        }

        #endregion Constructor

        #region Dependency Properties

        // Properties used for the validation rules on the link password screen.

        public string CurrentLinkPassword
        {
            get { return m_currentPassword; }
            set
            {
                m_currentPassword = value;
                NotifyOfPropertyChange(() => CurrentLinkPassword);
            }
        }

        public string NewLinkPassword
        {
            get { return m_passwordNew; }
            set
            {
                m_passwordNew = value;
                NotifyOfPropertyChange(() => NewLinkPassword);
            }
        }

        public string ConfirmLinkPassword
        {
            get { return m_passwordConfirm; }
            set
            {
                m_passwordConfirm = value;
                NotifyOfPropertyChange(() => ConfirmLinkPassword);
            }
        }

        /// <summary>
        /// Reading this property has a side effect: for a CPE, or for a BTS that is not On or
        /// Bringing_Up, it sets m_resyncRequired, which later triggers the resync prompt. It
        /// returns an empty string for any other device type, and SetLinkPassword then fails.
        /// </summary>
        private string LinkPasswordAttribute
        {
            get
            {
                if (m_device is ICpe)
                {
                    m_resyncRequired = true;
                    return MibAttributes.SiteLinkPassword;
                }
                if (m_device is IBts)
                {
                    // A running BTS, On or Bringing_Up, takes the plain link password attribute
                    // and needs no resync afterwards.
                    if (((IBts)m_device).Status == BLConsts.eBtsStates.On ||
                        ((IBts)m_device).Status == BLConsts.eBtsStates.Bringing_Up)
                    {
                        return MibAttributes.LinkPassword;
                    }

                    m_resyncRequired = true;
                    return MibAttributes.SiteLinkPassword;
                }

                return string.Empty;
            }
        }

        public string ChangePasswordView { get; set; }

        #endregion Dependency Properties

        #region Internal Properties
        // Indicator that flags the beginning of validation
        private bool m_beginValidation;

        // Validation mode
        internal bool ValidationEnabled
        {
            // Turning this on re-raises change notifications for all three fields, so the bindings
            // query the indexer again and show their errors.
            get { return m_beginValidation; }
            set
            {
                m_beginValidation = value;
                if (m_beginValidation)
                {
                    NotifyOfPropertyChange(() => CurrentLinkPassword);
                    NotifyOfPropertyChange(() => NewLinkPassword);       // Should show "*" assosiated with the property                
                    NotifyOfPropertyChange(() => ConfirmLinkPassword);   // Should show "*" assosiated with the property
                }
            }
        }

        // Link Password validations on the Link Password screen
        private bool m_isErrorOnPage;

        /// <summary>
        /// The checks run in order and stop at the first failure. A bad current password or a bad
        /// confirmation also clears NewLinkPassword, and that write raises a property change.
        /// </summary>
        internal bool IsErrorOnPage
        {
            get
            {
                var errorMessage = string.Empty;

                // we shuld not try to verify new passwords if the new password is wrong.
                bool isCurrentLinkPasswordValid = CheckCurrentLinkPassword(out errorMessage);
                if(!isCurrentLinkPasswordValid)
                {
                    // Empty Another fields
                    NewLinkPassword = string.Empty;

                    return true;
                }
                if (!IsLinkPasswordValid(NewLinkPassword, out errorMessage))
                {
                    return true;
                }
                if (!IsConfirmLinkPasswodValid(out errorMessage))
                {
                    // Empty Another fields
                    NewLinkPassword = string.Empty;

                    return true;
                }

                return false;
            }
        }
        #endregion Internal Properties

        #region Help IDs for each page
        public string HelpID
        {
            get { return GetType().ToString(); }
        } 
        #endregion

        #region Commands and related functions

        #region Forgot Password

        /// <summary>
        ///   Gets the Forgot Password Command.
        /// </summary>
        public ICommand ForgotPasswordCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(a => LinkPasswordFromDialog());
            }
        }

        /// <summary>
        /// The forgotten-password flow is refused in secured mode and for devices that UiHelper
        /// rejects; both cases show the same message.
        /// </summary>
        private void LinkPasswordFromDialog()
        {
            if (BLConsts.SecurityMode.Secured == m_device.Security.SecurityMode)
            {
                MessageBoxViewModel.Show(GlobalResource.LinkPasswordWhenModeSecured, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                return;
            }
            else if (!UiHelper.CanRestoreForgottenPasswordForDevice(m_device))
            {
                MessageBoxViewModel.Show(GlobalResource.LinkPasswordWhenModeSecured, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                return;
            }

            // Open New modul
            var viewModel = new ForgotLinkPasswordViewModel(m_device);
            IoC.Get<IWindowManager>().ShowDialog(viewModel);   // Show new modul

            // Get the results from the sub-viewmodel
            if (!viewModel.IsSuccessfull) return;

            // Show the Alternative Link Password in the current link password text box
            UpdateCurrentAlternativeString(viewModel.AlternativeString);

            // need to match different validation rules for current link password in the external mode
            m_externalMode = true;
        }

        private void UpdateCurrentAlternativeString(string newPasswordStr)
        {
            if (!string.IsNullOrEmpty(newPasswordStr))
            {
                CurrentLinkPassword = newPasswordStr;
            }
        }
        #endregion Forgot Password

        /// <summary>
        ///   Gets the OkCommand.
        /// </summary>
        public ICommand OkCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(a => OnOkPressed());
            }
        }

        /// <summary>
        ///   Gets the CancelCommand.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(a => Cancel());
            }
        }

        /// <summary>
        /// ok button pressed event handler
        /// </summary>
        private void OnOkPressed()
        {
            // Current Link Password validation
            ValidationEnabled = true;
            if (IsErrorOnPage)
            {
                return;
            }

            if (MessageBoxViewModel.Show(GlobalConsts.WmuxAskBeforeLinkPasswordChange, string.Empty,
                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                string errMessage = String.Empty;
                // A false result means the request was never sent, so the dialog closes here; on
                // success, closing is left to the callback.
                if (!SetLinkPassword(out errMessage))
                {
                    MessageBoxViewModel.Show(errMessage, string.Empty, MessageBoxButton.OK, MessageBoxImage.Hand);
                    TryClose(); //End with failure
                    return;
                }
            }
        }

        /// <summary>
        /// close form and discard changes
        /// </summary>
        private void Cancel()
        {
            TryClose();  // End with failure
        }

        #endregion Commands and related functions

        #region Methods

        /// <summary>
        /// Validates the current password and, when valid, caches its encrypted form. Normal
        /// passwords go through the usual length and character rules; recovery strings only need
        /// exactly 32 characters and use a different encryption. Any exception is logged and counts
        /// as invalid.
        /// </summary>
        private bool CheckCurrentLinkPassword(out string errorMsg)
        {
            bool validResult = false;
            errorMsg = String.Empty;
            try
            {
                if (!m_externalMode)
                {
                    if (this.IsLinkPasswordValid(this.CurrentLinkPassword, out errorMsg))
                    {
                        this.m_encryptedCurrentLinkPassword = CAESCrypto.EncryptString(this.CurrentLinkPassword);
                        validResult = true;
                    }
                }
                else
                {
                    if (!string.IsNullOrEmpty(this.CurrentLinkPassword) &&
                        this.CurrentLinkPassword.Length == LEGAL_ALTERNATIVE_LP_LENGTH)
                    {
                        this.m_encryptedCurrentLinkPassword = CAESCrypto.EncryptAlternativeString(this.CurrentLinkPassword);
                        validResult = true;
                    }
                    else
                    {
                        errorMsg = GlobalConsts.WmuxWrongLinkPassword;
                        validResult = false;
                    }
                }
                return validResult;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return false;
        }

        // Link Password validations
        /// <summary>
        /// check if the user's LinkPassword is valid
        /// </summary>
        /// <returns>bool if the password is valid or not</returns>
        private bool IsLinkPasswordValid(string password, out string errorMsg)
        {
            bool validResult = false;
            errorMsg = string.Empty;

            try
            {
                if (!string.IsNullOrEmpty(password))
                {
                    if (password.Length >= Convert.ToInt32("8"))
                    {
                        if (password.Length <= Convert.ToInt32("16"))
                        {
                            // A period is excluded because SetLinkPassword uses "." to join the
                            // current and new encrypted values.
                            if (password.IndexOf(".") != -1 || password.IndexOf(";") != -1 ||
                                password.IndexOf(" ") != -1 || password.IndexOf("¿") != -1 ||
                                password.IndexOf("*") != -1 || password.IndexOf("@") != -1 ||
                                password.IndexOf("?") != -1 || password.IndexOf("|") != -1 ||
                                password.IndexOf("#") != -1)
                            {
                                errorMsg = GlobalConsts.WmuxLinkPasswordHasInvalidChars;
                                validResult = false;
                            }
                            else
                            {
                                errorMsg = String.Empty;
                                validResult = true;
                            }
                        }
                        else
                        {
                            errorMsg = GlobalConsts.WmuxLinkPasswordTooLong;
                            validResult = false;
                        }
                    }
                    else
                    {
                        errorMsg = GlobalConsts.WmuxLinkPasswordTooShort;
                        validResult = false;
                    }
                }
                else
                {
                    errorMsg = GlobalConsts.WmuxCurrentLinkPasswordEmpty;
                    validResult = false;
                }
                return validResult;
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message + Environment.NewLine + ex.StackTrace);
            }

            // If we reach here, it's an exception, let's fail the test
            return false;
        }

        /// <summary>
        /// Uses ordinal, case-sensitive equality against the new password. An empty confirmation
        /// fails before any comparison is made.
        /// </summary>
        private bool IsConfirmLinkPasswodValid(out string errorMsg)
        {
            errorMsg = String.Empty;
            if (String.IsNullOrEmpty(this.ConfirmLinkPassword))
            {
                errorMsg = GlobalConsts.WmuxNewLinkPasswordEmpty;
                return false;
            }
            if (!this.ConfirmLinkPassword.Equals(this.NewLinkPassword))
            {
                errorMsg = GlobalConsts.WmuxLinkPasswordsMismatch;
                return false;
            }
            return true;
        }

        /// <summary>
        /// set the desired linkPassword in the DataBase
        /// </summary>
        private bool SetLinkPassword(out string errorMsg)
        {
            try
            {
                errorMsg = String.Empty;
                // If the encrypted current link password is not available
                if (string.IsNullOrEmpty(this.m_encryptedCurrentLinkPassword) ||
                    string.IsNullOrEmpty(this.LinkPasswordAttribute))
                {
                    errorMsg = GlobalConsts.WmuxGeneralFailure;
                    return false;
                }

                // Encryption of the current password is done at the validation level
                string encryptedNewPassword = CAESCrypto.DoubleEncryption(this.NewLinkPassword);
                if (!String.IsNullOrEmpty(encryptedNewPassword))
                {
                    // The payload is the encrypted current password, a ".", then the encrypted new
                    // password.
                    string encryptedNewLinkPassword = this.m_encryptedCurrentLinkPassword +
                        "." + encryptedNewPassword;
                    // The attribute is read again here, so the resync flag ends up set the same
                    // way either way.
                    m_device.SetAttributeData(LinkPasswordAttribute, encryptedNewLinkPassword, 0);
                    m_device.SetDataRequest(BLConsts.eMPBLInterrupts.Interrupt9_SubmitMIB1Req, SetPasswordCallback);
                }

                return true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                errorMsg = GlobalConsts.WmuxGeneralFailure;
            }

            return false;
        }

        /// <summary>
        /// Called when the submit finishes. A null argument or any error reports failure. On
        /// success, a resync may be offered. Either way the dialog then closes.
        /// </summary>
        private void SetPasswordCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalConsts.WmuxLinkPasswordModificationFailed,
                                    string.Empty,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Asterisk);
            }
            else
            {
                MessageBoxViewModel.Show(GlobalConsts.WmuxLinkPasswordModificationSucceed,
                                    string.Empty,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Asterisk);

                if (m_resyncRequired)
                {
                    // When PM is supported the resync value is "-1", otherwise "0"; this is sent
                    // only if the user confirms.
                    string resyncVal = "0";
                    if (m_device.Support.PmSupported)
                    {
                        resyncVal = "-1";
                    }

                    if (MessageBoxViewModel.Show(GlobalConsts.WmuxAskBeforeReSynch, string.Empty, MessageBoxButton.YesNo, MessageBoxImage.Question) ==
                        MessageBoxResult.Yes)
                    {
                        m_device.SetAttributeData(MibAttributes.AirResync, resyncVal, 0);
                        m_device.SetDataRequest(BLConsts.eMPBLInterrupts.Interrupt7_SubmitMIB3Req, null);
                    }
                }
            }

            TryClose();
        }
        #endregion Methods

        #region IDataErrorInfo
        /// <summary>
        /// An error message indicating what is wrong with this object. The default is an empty string ("").
        /// </summary>
        public string Error
        {
            get { return String.Empty; }
        }

        /// <summary>
        /// Gets the error message for the property with the given name.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                {
                    return string.Empty;   // Valid
                }

                // The indexer returns only the message text. The m_isErrorOnPage value set here
                // holds a validity result (true means valid) and is never read.
                m_isErrorOnPage = false;
                string errorMessage = String.Empty; 

                switch (columnName)
                {
                    case "CurrentLinkPassword":
                        m_isErrorOnPage = CheckCurrentLinkPassword(out errorMessage);
                        break;
                    case "NewLinkPassword":
                        m_isErrorOnPage = IsLinkPasswordValid(NewLinkPassword, out errorMessage);
                        // Reuses the shared validator but swaps in a message that names the new
                        // password rather than the current one.
                        if (errorMessage.Equals(GlobalConsts.WmuxCurrentLinkPasswordEmpty))
                        {
                            // New link password can't be empty, but confirm can (when the new link password is not empty).
                            errorMessage = GlobalConsts.WmuxNewLinkPasswordEmpty;
                        }
                        break;
                    case "ConfirmLinkPassword":
                        m_isErrorOnPage = IsConfirmLinkPasswodValid(out errorMessage);
                        break;
                }

                return errorMessage;
            }
        }

        #endregion IDataErrorInfo
    }
}
