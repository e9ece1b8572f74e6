/*
 * Collects a numeric project code and asks the process controller to open that project. OK checks
 * the entry in three steps: empty, not an integer, then fewer than five characters. It stops at
 * the first failure and shows that failure's message through ErrorMessage. A valid code becomes
 * the shared project id, the project name is cleared, the controller opens the project and the
 * window closes. Closing by either command empties the entered code.
 */
using System;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Pages.ViewModels
{
    public class ConfigureConnectionToServerViewModel : ObjectViewModel
    {
        #region members

        /// <summary>
        /// Validation messages. Only one is shown at a time: the message of the first check that
        /// fails.
        /// </summary>
        private const string STRING_EMPTY_ERROR = "String cannot be empty";
        private const string STRING_NOT_NUMERIC_ERROR = "Code should be numeric";
        private const string CODE_TOO_SHORT_ERROR = "Project code should be 5 digits at least";
        private bool _isErrorOnPage;
        private string _errorMessage;
        private string _projectCode;
        private readonly IFtaScreenManager _screenManager;
        private readonly IFtaSharedDataService _sharedData;
        private readonly IFtaProcessController _controller;

        #endregion

        #region properties
        
        public bool IsErrorOnPage
        {
            get { return _isErrorOnPage; }
            set
            {
                _isErrorOnPage = value;
                NotifyOfPropertyChange(() => IsErrorOnPage);
            }
        }
        public string ProjectCode
        {
            get { return _projectCode; }
            set
            {
                _projectCode = value;
                NotifyOfPropertyChange(() => ProjectCode);
            }
        }
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set
            {
                _errorMessage = value;
                NotifyOfPropertyChange(() => ErrorMessage);
            }
        }
        #endregion

        #region Commands

        public ICommand CloseWindowCommand
        {
            get
            {
                return ActionCommand.Do(CloseWindow);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(ChangeProjectandClose);
            }
        }
        #endregion

        #region cTor

        public ConfigureConnectionToServerViewModel()
        {
            _sharedData = IoC.Get<IFtaSharedDataService>();
            _controller = IoC.Get<IDataAccess>().FtaController;
            _screenManager = IoC.Get<IFtaSharedDataService>().ScreenManager;
        }

        #endregion



        #region functions

        private void CloseWindow()
        {
            // Cleared before closing so that a reopened window does not show the last code.
            ProjectCode = string.Empty;
            _screenManager.CloseConnectionToServerWindow();
        }
        private void ChangeProjectandClose()
        {
            if (string.IsNullOrEmpty(ProjectCode))
            {
                ErrorMessage = STRING_EMPTY_ERROR;
                return;
            }
            int projectCode;
            // int.TryParse rejects text outside the Int32 range, so an entry above 2147483647 gets
            // the numeric error rather than the length error.
            if (!int.TryParse(ProjectCode, out projectCode))
            {
                ErrorMessage = STRING_NOT_NUMERIC_ERROR;
                return;
            }
            // Length is measured on the text, not on the number. "00123" has five characters and
            // passes, and the stored project id becomes 123.
            if (ProjectCode.Length < 5)
            {
                ErrorMessage = CODE_TOO_SHORT_ERROR;
                return;
            }


            // The id is set and the name cleared before OpenProject is called, so both are in
            // place when it runs.
            _sharedData.ProjectId = projectCode;
            _sharedData.ProjectName = string.Empty;
            _controller.OpenProject();
            CloseWindow();
        }

        #endregion

        /// <summary>
        /// Empties ErrorMessage, which removes the shown validation message.
        /// </summary>
        public void RemoveErrorAction()
        {
            ErrorMessage = string.Empty;
        }
    }
}
