using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;

namespace VelmeVan
{
    /// <summary>
    /// The touch app's message dialog, shown with IWindowManager.ShowDialog: an error or a notice
    /// (IsErrorNotification, closed with OK) or the question before closing the app
    /// (IsCloseNotification, answered Yes or No; IsApproved tells the answer after the dialog).
    /// </summary>
    public class FtaMessageBoxViewModel : Screen
    {
        private string _featureName;

        public string FeatureName
        {
            get { return _featureName; }
            set
            {
                _featureName = value;
                DisplayName = value;
                NotifyOfPropertyChange(() => FeatureName);
            }
        }

        public string ErrorMessage { get; set; }
        public bool IsErrorNotification { get; set; }
        public bool IsCloseNotification { get; set; }
        public bool IsApproved { get; private set; }

        public string Message
        {
            get { return IsCloseNotification ? "Close the application?" : ErrorMessage; }
        }

        public ICommand ApproveCommand
        {
            get { return ActionCommand.Do(() => Close(true)); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(() => Close(false)); }
        }

        private void Close(bool approved)
        {
            IsApproved = approved;
            TryClose(approved);
        }
    }
}
