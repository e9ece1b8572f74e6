/*
 * Collects a read-write and a read-only community string, each typed twice, plus a target folder,
 * and turns them into an encrypted community file. The four text properties notify their partner
 * field, so the new and confirm boxes re-evaluate together, and ValidationEnabled re-raises all
 * four when generation starts. Generate first reads IsErrorOnPage, which checks the folder and
 * then each pair in both directions through IsCommunityValid and shows the first error found. Only
 * after that is a plain-text temp file written, encrypted into community.dat in the chosen folder,
 * deleted, and the dialog closed.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Forms;
    using System.Windows.Input;
    using GlobalConsts = WmuxCommonCS.GlobalConsts;
    using GlobalResource = WmuxCommonCS.GlobalResource;
    using ErrorLogger = WmuxCommonCS.ErrorLogger;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using GlobalMethods = WmuxCommonCS.GlobalMethods;
    using CAESCryptoNEW = WmuxCommonCS.CAESCryptoNEW;

    using BraveRo.Dialogs.ViewModels;

    using WmuxDALIntefaces;
    
    internal class EncryptCommunityViewModel : Caliburn.Micro.Screen, ICommunityViewModel, IHaveHelpId
    {
        private const string LINE_DELIMITER = "|";
        private const string WINDOW_TITLE = "Community Encryption";
        private const string ENCRYPTION_COMMUNITY_FOLDER = "Encryption Community Folder";
        /// <summary>
        /// Device whose product MAC address is passed to the community text check; it is also
        /// exposed read-only through Device.
        /// </summary>
        private IDevice m_device;

        private string _mWindowTitle = "Generate a Community File";
        private bool _mApplyEnabled = true;
        private string _summarySetMesage = string.Empty;
        private readonly IRuntimeSettings _settings;
        private string _encryptionCommunityFolderPath;

        private string _mReadWriteCommNew;
        private string _mReadWriteCommConfirm;
        private string _mReadOnlyCommNew;
        private string _mReadOnlyCommConfirm;
        private bool _mBeginValidation;
        private bool _mIsErrorOnPage;

        #region Constructors

        /// <summary>
        /// Keeps the device for validation and resolves runtime settings with IoC.Get, so the
        /// container must be configured before this dialog is built.
        /// </summary>
        public EncryptCommunityViewModel(IDevice device)
        {
            m_device = device;
            _settings = IoC.Get<IRuntimeSettings>();
        }


        #endregion

        #region ICommunityViewModel

        public string WindowTitle
        {
            get { return _mWindowTitle; }
            set
            {
                _mWindowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }


        #endregion

        #region IDataErrorInfo

        public string EncryptionCommunityFolderPath
        {
            get
            {
                return _encryptionCommunityFolderPath;
            }
            set
            {
                _encryptionCommunityFolderPath = value;
                NotifyOfPropertyChange(() => EncryptionCommunityFolderPath);
            }
        }

        public bool IsBusy { get; set; }

        /// <summary>
        /// Always false, so the page never reports unsaved edits.
        /// </summary>
        public bool IsPageDirty
        {
            get { return false; }
        }

        /// <summary>
        /// Setting true re-raises change notifications for all four community fields so bound views
        /// query them again; setting false only stores the flag. If _mIsErrorOnPage is set at that
        /// moment, the flag drops back to false right after the notifications.
        /// </summary>
        public bool ValidationEnabled
        {
            get { return _mBeginValidation; }
            set
            {
                _mBeginValidation = value;
                if (!_mBeginValidation)
                {
                    return;
                }
                NotifyOfPropertyChange(() => ReadWriteCommNew);
                NotifyOfPropertyChange(() => ReadWriteCommConfirm);
                NotifyOfPropertyChange(() => ReadOnlyCommNew);
                NotifyOfPropertyChange(() => ReadOnlyCommConfirm);
                if (_mIsErrorOnPage)
                {
                    _mBeginValidation = false;
                }
            }
        }


        /// <summary>
        /// Getter with a side effect: each read can show a message box. Checks run in a fixed order
        /// (folder path, read-write new against confirm, confirm against new, then the same two for
        /// read-only), and once one fails the rest are skipped, so errMessage keeps the first
        /// failure. Checking both directions runs the text and postfix rules on the confirm entry
        /// as well. Example: with a folder set and a read-write pair that passes the text rules but
        /// differs, the mismatch message from the first pair check is shown.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                string errMessage = string.Empty;
                bool isError = false;

                if (string.IsNullOrEmpty(this.EncryptionCommunityFolderPath))
                {
                    errMessage = GlobalResource.pathMsgWmuxCommunityStringEmpty;
                    isError = true;
                }
                if (!isError && !IsCommunityValid(ReadWriteCommNew, ReadWriteCommConfirm, out errMessage))
                {
                    isError = true;
                }

                if (!isError && !IsCommunityValid(ReadWriteCommConfirm, ReadWriteCommNew, out errMessage))
                {
                    isError = true;
                }

                if (!isError && !IsCommunityValid(ReadOnlyCommNew, ReadOnlyCommConfirm, out errMessage))
                {
                    isError = true;
                }

                if (!isError && !IsCommunityValid(ReadOnlyCommConfirm, ReadOnlyCommNew, out errMessage))
                {
                    isError = true;
                }

                if (isError)
                {
                    MessageBoxViewModel.Show(errMessage, WINDOW_TITLE, MessageBoxButton.OKCancel, MessageBoxImage.None,
                                            false, null);
                    return true;
                }
                
                return false;
            }
        }

        /// <summary>
        /// Each setter of the four community fields also notifies its partner (new with confirm),
        /// so an error display bound to the other box re-evaluates when either side changes.
        /// </summary>
        public string ReadWriteCommNew
        {
            get { return _mReadWriteCommNew; }
            set
            {
                _mReadWriteCommNew = value;
                NotifyOfPropertyChange(() => ReadWriteCommNew);
                NotifyOfPropertyChange(() => ReadWriteCommConfirm);
            }
        }

        public string ReadWriteCommConfirm
        {
            get { return _mReadWriteCommConfirm; }
            set
            {
                _mReadWriteCommConfirm = value;
                NotifyOfPropertyChange(() => ReadWriteCommConfirm);
                NotifyOfPropertyChange(() => ReadWriteCommNew);
            }
        }

        public string ReadOnlyCommNew
        {
            get { return _mReadOnlyCommNew; }
            set
            {
                _mReadOnlyCommNew = value;
                NotifyOfPropertyChange(() => ReadOnlyCommNew);
                NotifyOfPropertyChange(() => ReadOnlyCommConfirm);
            }
        }

        public string ReadOnlyCommConfirm
        {
            get { return _mReadOnlyCommConfirm; }
            set
            {
                _mReadOnlyCommConfirm = value;
                NotifyOfPropertyChange(() => ReadOnlyCommConfirm);
                NotifyOfPropertyChange(() => ReadOnlyCommNew);
            }
        }



        /// <summary>
        /// Decides whether GenerateCommand can execute.
        /// </summary>
        public bool ApplyEnabled
        {
            get
            {
                return _mApplyEnabled;
            }
            set
            {
                _mApplyEnabled = value;
                NotifyOfPropertyChange(() => ApplyEnabled);
            }
        }   

        public IDevice Device
        {
            get
            {
                return m_device;
            }
        }
        #endregion
        #region IHaveHelpId Members

        /// <summary>
        /// Returns the full runtime type name, for example
        /// PelveTro.Dialogs.ViewModels.EncryptCommunityViewModel, because base.GetType() still
        /// reports the actual object type.
        /// </summary>
        public string HelpID
        {
            get
            {
                return base.GetType().ToString();
            }
        }
        #endregion
        #region Commands

        /// <summary>
        /// A new command object is built on every read; it can execute only while ApplyEnabled is
        /// true.
        /// </summary>
        public ICommand GenerateCommand
        {

            get
            {
                return ActionCommand<Object>
                    .When(a => ApplyEnabled)
                    .Do(a => OnGeneratePressed());
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<Object>
                    .When(a => true)
                    .Do(a => Cancel());
            }
        }

        /// <summary>
        /// Opens the folder picker that fills EncryptionCommunityFolderPath.
        /// </summary>
        public ICommand UpdateBackupPathCommand
        {
            get { return ActionCommand.Do(UpdateBackupPath); }
        }

        #endregion
        #region Event Handlers

        /// <summary>
        /// Opens the browser at the current folder path. Any result other than OK leaves the path
        /// untouched; otherwise the selected folder becomes the target for community.dat and raises
        /// its change notification.
        /// </summary>
        private void UpdateBackupPath()
        {
            FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog
            {
                Description = ENCRYPTION_COMMUNITY_FOLDER,
                RootFolder = System.Environment.SpecialFolder.MyComputer,
                ShowNewFolderButton = true,
                SelectedPath = this.EncryptionCommunityFolderPath
            };

            if (folderBrowserDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            this.EncryptionCommunityFolderPath = folderBrowserDialog.SelectedPath;
        }


        /// <summary>
        /// Shows a ForgotCommunityViewModel for the same device modally, passing false as its
        /// second argument, and reads its IsSuccessfull result into a local after the dialog
        /// closes.
        /// </summary>
        private void CommunityFromDialog()
        {
            var communityFromScratchViewModel = new ForgotCommunityViewModel(m_device, false);
            IoC.Get<IWindowManager>().ShowDialog(communityFromScratchViewModel);
            bool communityStringIsValid = communityFromScratchViewModel.IsSuccessfull;
        }

        /// <summary>
        /// Runs validation, writes the temp file, encrypts it into the target folder, deletes the
        /// temp copy and closes. An invalid page returns after IsErrorOnPage has already shown its
        /// message, so the dialog stays open for correction.
        /// </summary>
        private void OnGeneratePressed()
        {
            //create a file and generate a community to read only and read write comms.
            try
            {
                // Turning validation on before the check makes the bound fields refresh their
                // error state.
                ValidationEnabled = true;
                if (IsErrorOnPage)
                {
                    return;
                }

                // The temp file sits in the Files subfolder of the NMS temp folder; the output is
                // always named community.dat inside the chosen folder.
                string tempCommunityFile = GlobalConsts.NmsTempFolderPath + @"\Files\community.txt";
                string dataEncryptedFile = EncryptionCommunityFolderPath + @"\community.dat";
                // Opened in append mode: if a community.txt already exists, the two new lines are
                // added after its old content instead of replacing it. Each line is a fixed prefix
                // plus the raw value, for example Read-WriteComm:abc.
                using (System.IO.StreamWriter writer = new System.IO.StreamWriter(tempCommunityFile, true))
                {
                    writer.WriteLine("Read-WriteComm:" + ReadWriteCommNew);
                    writer.WriteLine("Read-OnlyComm:" + ReadOnlyCommNew);
                }

                // The temp file is deleted only after encryption returns. If EncryptFile throws,
                // the catch runs and the plain-text file is left on disk.
                // The key is the app setting "communityfilekey", the one the login screen (004) decrypts with.
                CAESCryptoNEW.EncryptFile(tempCommunityFile, dataEncryptedFile, GlobalMethods.GetAppSettingsKey("communityfilekey"));
                if (System.IO.File.Exists(tempCommunityFile))
                {
                    System.IO.File.Delete(tempCommunityFile);
                }
                // Closing happens only after encryption and cleanup return; any exception jumps to
                // the catch and keeps the dialog open.
                TryClose();
            }
            catch (Exception ex)
            {
                // The failure is logged with its stack trace and message, then a generic
                // cannot-create-file message is shown with an empty title.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                MessageBoxViewModel.Show(GlobalResource.frmLoginMsg_CantCreateFile, string.Empty, MessageBoxButton.OKCancel, MessageBoxImage.None, false, null);                
            }
        }

        #endregion

        #region Helper Methods

        private void FileEncryption(string location)
        {

        }

        /// <summary>
        /// Closes without writing anything.
        /// </summary>
        private void Cancel()
        {
            TryClose();
        }

        private void Clear()
        {
            _summarySetMesage = string.Empty;
        }

        /// <summary>
        /// Rules run in order and the first failure wins: the device-aware text check, the postfix
        /// check, an empty confirm entry, a mismatch, then the two reserved default values.
        /// String.Equals here is ordinal and case-sensitive, so entries that differ only in case
        /// count as a mismatch. The second reserved value is "public-bru" followed by the hex
        /// constant in decimal text, because concatenating an int calls its ToString(). Any
        /// exception is logged and reported as "General error.".
        /// </summary>
        private bool IsCommunityValid(string newCommunityStr, string confirmedCommStr, out string errMessage)
        {
            try
            {
                errMessage = string.Empty;

                // errMessage is passed by ref, so the helper can replace the empty default with
                // its own text.
                if (!GlobalMethods.isCommunityTextValid(newCommunityStr, ref errMessage, m_device.Product.EthMacAddress, false))
                    return false;

                if (!GlobalMethods.isCommunityPostfixValid(newCommunityStr, ref errMessage))
                    return false;

                if (string.IsNullOrEmpty(confirmedCommStr))
                {
                    errMessage = GlobalConsts.WmuxCommunityStringEmpty;
                    return false;
                }
                else if (!newCommunityStr.Equals(confirmedCommStr))
                {
                    errMessage = GlobalConsts.WmuxCommunitiesMismatch;
                    return false;
                }
                else if (newCommunityStr.Equals("public-bru1") || newCommunityStr.Equals("public-bru" + 0x1001))
                {
                    errMessage = GlobalConsts.WmuxSetToDefaultError;
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                errMessage = "General error.";
                return false;
            }
        }

        #endregion
        #region IDataErrorInfo Members

        /// <summary>
        /// Always empty, so no object-level error is reported.
        /// </summary>
        public string Error
        {
            get { return string.Empty; }
        }
        #endregion
    }
}
