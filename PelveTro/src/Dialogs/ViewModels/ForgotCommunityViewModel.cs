/*
 * Dialog that asks for an alternative community string or password and accepts it only if it
 * matches a value derived from the device's Ethernet MAC. Errors are shown through IDataErrorInfo,
 * but only after the first OK press. From then on the indexer reruns IsAlternativeCommunityValid
 * each time the view asks about AlternativeCommunity. A matching entry sets IsSuccessfull and
 * closes the dialog, so a caller can read that flag once the dialog ends to tell success from
 * cancel. The mode flag passed to the constructor picks the title and the error texts, and in
 * password mode a failed community-format check is not enforced.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.ComponentModel;
    using System.Windows.Input;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    internal class ForgotCommunityViewModel:Screen,IDataErrorInfo
    {
        private readonly IDevice m_device;
        
        /// <summary>
        /// Set only by a successful OK; it stays false when the dialog is cancelled or closed any
        /// other way.
        /// </summary>
        private bool m_successfull = false;
        
        /// <summary>
        /// False until OK is first pressed, so an empty field shows no error when the dialog opens.
        /// </summary>
        private bool m_beginValidation = false;
        
        private string m_windowTitle;
        
        #region Properties
        public string WindowTitle
        {
            get { return m_windowTitle; }
            set
            {
                m_windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }

        public string AlternativeCommunity
        {
            get { return m_alternativeReadWriteCommunity; }
            set
            {
                m_alternativeReadWriteCommunity = value;
                NotifyOfPropertyChange(() => AlternativeCommunity);
            }
        }

        public bool IsSuccessfull
        {
            get { return m_successfull; }
            set { m_successfull = value; }
        }

        public bool ValidationEnabled
        {
            get { return m_beginValidation; }
            
            set
            {
                    m_beginValidation = value;
                    // Turning validation off raises nothing. Turning it on raises a change for
                    // AlternativeCommunity, so the binding re-reads the indexer and shows any
                    // error at once.
                    if (m_beginValidation == false)
                        return;
                    NotifyOfPropertyChange(() => AlternativeCommunity);
            }
        }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        public IDevice Device
        {
            get { return m_device; }
        }

        private string m_alternativeReadWriteCommunity = string.Empty;
        #endregion

        public ForgotCommunityViewModel(IDevice device, bool isForgottenPaswwordMode)
        {
            m_device = device;
            IsForgottenPasswordMode = isForgottenPaswwordMode;

            if (IsForgottenPasswordMode)
            {
                WindowTitle = "Alternative Password";
            }
            else
            {
                // Devices that support multi-user SNMP get the shorter "Alternative Community"
                // title; all others also mention a password.
                WindowTitle = device.Support.MultiUserSnmpSupported ?
                    "Alternative Community - " + m_device.Name :
                    "Alternative Community/Password - " + m_device.Name;
            }
        }

        public bool IsForgottenPasswordMode
        {
            get;
            set;
        }

        public ICommand OkCommand
        {
            // Always enabled; each read of the property builds a new command object.
            get => ActionCommand<object>.When((a)=> true)
                .Do((a) => OnOkPressed());
        }

        public ICommand CancelCommand
        {
            get => ActionCommand<object>.When((a) => true).
                Do((a) => Cancel());
        }

        private void Cancel()
        {
            TryClose();
        }

        private void OnOkPressed()
        {
            ValidationEnabled = true;
            try
            {
                // An empty entry returns here, but since validation is now enabled the indexer
                // still reports the empty-string error.
                if (string.IsNullOrEmpty(m_alternativeReadWriteCommunity)) 
                    return;
                string error;

                // When validation fails nothing more happens here; the message reaches the user
                // through the indexer binding.
                if (IsAlternativeCommunityValid(out error))
                {
                    
                    m_successfull = true;
                    Cancel();
                }

            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        private bool IsAlternativeCommunityValid(out string errorMessage)
        {
            errorMessage = string.Empty;

            try
            {
                if (string.IsNullOrEmpty(AlternativeCommunity))
                {
                    errorMessage = IsForgottenPasswordMode? GlobalResource.ForgottenPasswordStringEmpty : GlobalConsts.WmuxCommunityStringEmpty;
                    return false;
                }

                // The format check only rejects input outside password mode; in password mode a
                // failed check falls through to the MAC comparison below.
                if (!GlobalMethods.isCommunityTextValid(AlternativeCommunity, ref errorMessage, m_device.Product.EthMacAddress, false) &&
                    !IsForgottenPasswordMode)
                { 
                    errorMessage = GlobalConsts.WmuxWrongRWCommunity;
                    return false;
                }
                
                string mac = m_device.Product.EthMacAddress ?? string.Empty;

                // The only accepted value is CAESCrypto.EncryptString of the Ethernet MAC, or of
                // an empty string when the MAC is null; string.Equals compares ordinally, so case
                // must match.
                if (!AlternativeCommunity.Equals(CAESCrypto.EncryptString(mac)))
                {

                    errorMessage = IsForgottenPasswordMode ? 
                        GlobalResource.WrongAlternativePassword:GlobalConsts.WmuxWrongRWCommunity;                    
                    return false;
                }

                return true;
            }
            catch (Exception err)
            {
                // Any exception is logged and counted as invalid input.
                ErrorLogger.addToLog(err.StackTrace, err.Message);
                return false;
            }
        }

        #region Implementation of IDataErrorInfo

        public string Error
        {
           // Object-level error is always empty; only the per-property indexer reports problems.
           get { return string.Empty; }
        }

        public string this[string columnName]
        {
            get
            {
                // Before the first OK press every property reports no error, whatever its content.
                if (!ValidationEnabled)
                    return string.Empty;

                string errorMessage = string.Empty;              

                // Only AlternativeCommunity is validated; any other property name yields an empty
                // message.
                if (columnName == "AlternativeCommunity")
                {
                    IsAlternativeCommunityValid(out errorMessage);                    
                }

                return errorMessage;
            }
        }
        #endregion
    }
}
