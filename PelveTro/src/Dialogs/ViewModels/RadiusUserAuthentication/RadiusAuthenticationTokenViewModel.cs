/*
 * Collects a 16-character RADIUS authentication token twice, together with an output folder, and
 * validates them through the string indexer. It then passes the token to RadiusTokenFileHelper for
 * that folder and sends the returned line to the device as the user authentication token
 * attribute. Validation stays silent until the first Generate turns ValidationEnabled on. That
 * setter raises change notifications for the three bound inputs, and the indexer sets
 * m_isErrorOnPage whenever a field fails. GenerateToken resets the flag, enables validation and
 * then reads IsErrorOnPage, so its decision depends on the indexer being consulted in between. The
 * dialog closes on the UI thread only after the device reports no SNMP error.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALImpl.Classes.Helpers;
using BraveRo.Dialogs.ViewModels;
using System.Windows.Input;
using Clipboard = System.Windows.Forms.Clipboard;

namespace PelveTro.Dialogs.ViewModels.RadiusUserAuthentication
{
    public class RadiusAuthenticationTokenViewModel : PageViewModel
    {
        #region Constants
        /// <summary>
        /// The required exact length. The new-token field checks it, and so does the confirm field
        /// before it compares the two tokens.
        /// </summary>
        private const int TokenLength = 16;
        #endregion Constants

        #region Variables

        private string _windowTitle = "Generate RADIUS Authentication Token";
        private string _tokenFolderPath;
        /// <summary>
        /// Shown as the description text of the folder picker.
        /// </summary>
        private const string RadiusTokenFolder = "RADIUS Authentocation Token Folder";
        private string _authenticationTokenNew;
        private string _authenticationTokenConfirm;

        #endregion Variables

        #region C'Tor. D'Tor
        public RadiusAuthenticationTokenViewModel(IDevice device)
            : base(device)
        {
        }
        #endregion C'Tor. D'Tor

        #region Commands
        public ICommand CancelCommand
        {
            get
            {
                // The predicate is always true, so the command is never disabled.
                return ActionCommand<object>.When(a => true)
                                          .Do(a => { Cancel(); });
            }
        }

        public ICommand UpdateTokenFolderCommand
        {
            get { return ActionCommand.Do(UpdateTokenFolder); }
        }

        public ICommand CopyTokenStringCommand
        {
            get { return ActionCommand.Do(CopyTokenString); }
        }

        public ICommand GenerateCommand
        {
            get { return ActionCommand<object>.Do(delegate { GenerateToken(); }); }
        }

        #endregion Commands

        #region Properties
        public string WindowTitle
        {
            get { return _windowTitle; }
            set
            {
                _windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }
        public string AuthenticationTokenNew
        {
            get { return _authenticationTokenNew; }
            set
            {
                _authenticationTokenNew = value;
                NotifyOfPropertyChange(() => AuthenticationTokenNew);
            }
        }
        public string AuthenticationTokenConfirm
        {
            get { return _authenticationTokenConfirm; }
            set
            {
                _authenticationTokenConfirm = value;
                NotifyOfPropertyChange(() => AuthenticationTokenConfirm);
            }
        }
        public string TokenFolderPath
        {
            get { return _tokenFolderPath; }
            set
            {
                _tokenFolderPath = value;
                NotifyOfPropertyChange(() => TokenFolderPath);
            }
        }
        #endregion Properties

        #region Private methods
        void Cancel()
        {
            TryClose();
        }

        void UpdateTokenFolder()
        {
            // The picker opens at the current folder path. Cancelling it keeps the existing path,
            // because the assignment below is skipped.
            var dlg = new FolderBrowserDialog
                      {
                          Description = RadiusTokenFolder,
                          RootFolder = System.Environment.SpecialFolder.MyComputer,
                          ShowNewFolderButton = true,
                          SelectedPath = TokenFolderPath
                      };

            if (DialogResult.OK != dlg.ShowDialog())
            {
                return;
            }

            TokenFolderPath = dlg.SelectedPath;
        }

        void CopyTokenString()
        {
            // Nothing is copied when no token has been typed, so the clipboard keeps its earlier
            // contents.
            if (string.IsNullOrEmpty(AuthenticationTokenNew))
            {
                return;
            }
            Clipboard.SetText(AuthenticationTokenNew);
        }

        void GenerateToken()
        {
            // The flag is cleared first, so only failures found in this pass block generation; an
            // error from an earlier attempt does not stick.
            m_isErrorOnPage = false;
            ValidationEnabled = true;
            if (IsErrorOnPage == true)
            {
                return;
            }

            // The helper receives the chosen folder and the new token, and the line it returns is
            // what goes to the device. It is called before the device request is sent.
            var helper = new RadiusTokenFileHelper(TokenFolderPath);
            var tokenLine = helper.SaveTokenLineToFile(AuthenticationTokenNew);

            m_device.SetAttributeData(MibAttributes.OduServiceUserAuthenticationToken, tokenLine);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.SetDataMultiStepFinished, SetCallback);
        }

        void SetCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.noError)
            {
                MessageBoxViewModel.Show(GlobalResource.OperationFailed, WindowTitle, MessageBoxButton.OK);
                return;
            }

            // The response callback may run off the UI thread, so closing is marshalled to the UI
            // thread.
            Dispatch.OnUiThread(TryClose);
        }
        #endregion Private methods

        #region IValidationInfo implemantation
        /// <summary>
        /// Returns an empty string while validation is off. Otherwise it returns the first failing
        /// rule for the named property and sets m_isErrorOnPage. Names not listed here pass.
        /// </summary>
        public override string this[string columnName]
        {
            get
            {
                if (ValidationEnabled == false)
                {
                    return String.Empty;
                }

                string errMsg = String.Empty;

                switch (columnName)
                {
                    case "TokenFolderPath":
                        {
                            // A failure from the shared text-box check is returned with its own
                            // message.
                            if (false == UiHelper.TxtBoxValidation(TokenFolderPath, out errMsg))
                            {
                                m_isErrorOnPage = true;
                                return errMsg;
                            }

                            // Directory.Exists is false for a null or empty path, for a path
                            // naming a file, and for a folder the process cannot access.
                            if (false == Directory.Exists(TokenFolderPath))
                            {
                                m_isErrorOnPage = true;
                                return "Output folder does not exist.";
                            }

                            break;
                        }
                    case "AuthenticationTokenNew":
                        {
                            if (false == UiHelper.TxtBoxValidation(AuthenticationTokenNew, out errMsg))
                            {
                                m_isErrorOnPage = true;
                                return errMsg;
                            }

                            if (AuthenticationTokenNew.Length != TokenLength)
                            {
                                m_isErrorOnPage = true;
                                return string.Format("Token length should be exactly {0} characters", TokenLength);
                            }
                            break;
                        }
                    case "AuthenticationTokenConfirm":
                        {
                            if (false == UiHelper.TxtBoxValidation(AuthenticationTokenConfirm, out errMsg))
                            {
                                m_isErrorOnPage = true;
                                return errMsg;
                            }

                            // The confirm field also reports the length error when the first token
                            // is missing or the wrong size. The mismatch message therefore appears
                            // only for a first token of the right length. For example, "abc" typed
                            // in both boxes gives the length error on both fields.
                            if (AuthenticationTokenNew == null || AuthenticationTokenNew.Length != TokenLength)
                            {
                                m_isErrorOnPage = true;
                                return string.Format("Token length should be exactly {0} characters", TokenLength);
                            }

                            // A case-sensitive ordinal comparison, so tokens that differ only in
                            // letter case do not match.
                            if (false == AuthenticationTokenNew.Equals(AuthenticationTokenConfirm))
                            {
                                m_isErrorOnPage = true;
                                return "The tokens you entered did not match";
                            }
                            break;
                        }
                    default:
                        break;
                }

                // For a passing field this returns whatever TxtBoxValidation left in errMsg; for
                // names not handled above it is empty.
                return errMsg;
            }
        }
        internal override bool ValidationEnabled
        {
            set
            {
                // Raising notifications for every validated property makes bound views ask the
                // indexer again, so errors appear or vanish as soon as the flag changes.
                m_beginValidation = value;
                NotifyOfPropertyChange(() => TokenFolderPath);
                NotifyOfPropertyChange(() => AuthenticationTokenNew);
                NotifyOfPropertyChange(() => AuthenticationTokenConfirm);
            }
            get
            {
                return m_beginValidation;
            }
        }
        #endregion IValidationInfo implemantation
    }
}
