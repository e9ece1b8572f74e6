/*
 * Backs a dialog that asks for an alternative link password for a device and closes with
 * IsSuccessfull set once a well-formed one is entered. Input binds to AlternativeString.
 * IDataErrorInfo reports its error only after the first OK press turns ValidationEnabled on, and
 * the same format check drives both the error text and the OK result. The check accepts exactly 32
 * characters, each a digit or a lowercase letter from a to f.
 */
using System;
using System.Linq;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Screen = Caliburn.Micro.Screen;

namespace PelveTro.Dialogs.ViewModels
{
    class ForgotLinkPasswordViewModel : Screen, System.ComponentModel.IDataErrorInfo, IHaveHelpId
    {
        private IDevice m_device;
        private bool m_successfull = false;
        private bool m_beginValidation;
        private string m_windowTitle;
        
        public string WindowTitle
        {
            get
            {
                return m_windowTitle;
            }
            set
            {
                m_windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }
                
        /// <summary>
        /// Starts empty, so the OK path returns without closing until something is typed.
        /// </summary>
        private string m_alternativeReadWriteCommunity = string.Empty;
        public string AlternativeString
        {
            get { return this.m_alternativeReadWriteCommunity; }
            set
            {
                this.m_alternativeReadWriteCommunity = value;
                NotifyOfPropertyChange(() => AlternativeString);
            }
        }

        public bool IsSuccessfull
        {
            get { return m_successfull; }
            set { m_successfull = value; }
        }

        public bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }

            // Turning validation on re-raises AlternativeString's change notification, so bound
            // views query the indexer again and show the error. Turning it off raises nothing.
            set
            {
                m_beginValidation = value;
                if (m_beginValidation == false)
                {
                    return;
                }

                NotifyOfPropertyChange(() => AlternativeString);
            }
        }

        public string AlternativeLinkPasswordText
        {
            get { return GlobalResource.frmAlternativeLinkPasswordMsg_PasswordLabel; }
        }

        public ForgotLinkPasswordViewModel(IDevice device)
        {
            m_device = device;
            // The title uses the device name, so the device must be non-null.
            WindowTitle = "Alternative Link Password - " + m_device.Name;
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => { OnOkPressed(); });
            }
        }
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => { Cancel(); });
            }
        }

        private void Cancel()
        {
            this.TryClose();
        }

        private void OnOkPressed()
        {
            // Validation starts on the first OK press, even when the field is empty.
            ValidationEnabled = true;

            try
            {
                // An empty entry neither closes the dialog nor changes IsSuccessfull.
                if (String.IsNullOrEmpty(m_alternativeReadWriteCommunity))
                {
                    return;
                }
                string errorMsg;
                if (IsAlternativeLinkPasswordValid(m_alternativeReadWriteCommunity, out errorMsg))
                {
                    m_successfull = true;
                    this.TryClose();
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and the dialog stays open.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private bool IsAlternativeLinkPasswordValid(string alternativeLinkPassword, out string errorMessage)
        {
            errorMessage = String.Empty;
            if (String.IsNullOrEmpty(alternativeLinkPassword))
            {
                errorMessage = GlobalResource.linkpswMsgWmuxNewLinkPasswordEmpty;
                return false;
            }
            if (alternativeLinkPassword.Length != ALTERNATIVE_LP_LENGTH)
            {
                errorMessage = GlobalConsts.WmuxWrongLinkPassword;
                return false;
            }
            // For example, "0123456789abcdef0123456789abcdef" passes. The same text with an
            // uppercase A, or cut to 31 characters, fails with the wrong-link-password message.
            if ((alternativeLinkPassword.ToCharArray().Any(a => (a < CHAR_ZERO || a > CHAR_NINE) && (a < CHAR_LCASE_A || a > CHAR_LCASE_F))))
            {
                errorMessage = GlobalConsts.WmuxWrongLinkPassword;
                return false;
            }
            return true;
        }

        public string Error
        {
            get { return string.Empty; }
        }

        public string this[string columnName]
        {
            get
            {
                // Before the first OK press, no field shows an error.
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }

                string result = string.Empty;
                switch (columnName)
                {
                    // Only AlternativeString is validated; any other name returns an empty string.
                    case "AlternativeString":
                        IsAlternativeLinkPasswordValid(AlternativeString, out result);
                        break;
                }
                return result;
            }
        }

        public string HelpID
        {
            get
            {
                // Help is looked up by the full type name, including its namespace.
                return this.GetType().ToString();
            }
        }

        #region Constants
        private const char CHAR_ZERO = '0';
        private const char CHAR_NINE = '9';
        private const char CHAR_LCASE_A = 'a';
        private const char CHAR_LCASE_F = 'f';
        private const int ALTERNATIVE_LP_LENGTH = 32;
        #endregion
    }
}
