/*
 * Keeps the PIN typed on the first page and its error text, both raising change notices for the
 * view. LoginCommand runs Login, which hands the PIN to the FTA controller of IDataAccess. A
 * rejected PIN sets the error and clears the entry; an accepted one clears the error.
 */
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// The first page: the PIN (IRuntimeSettings.FtaPinCode). The controller checks it and, when it
    /// fits, moves on to the mode selection.
    /// </summary>
    public class FtaLoginScreenViewModel : ObjectViewModel
    {
        internal const string ERROR_WRONG_PIN_CODE = "Incorrect PIN code";
        private string _pinCode;
        private string _errorMessage;

        public string PinCode
        {
            get { return _pinCode; }
            set
            {
                _pinCode = value;
                NotifyOfPropertyChange(() => PinCode);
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

        public ICommand LoginCommand
        {
            get { return ActionCommand.Do(Login); }
        }

        public void Login()
        {
            // A null PIN is sent as an empty string, so the controller always gets a string. IoC
            // must supply an IDataAccess here, because the result is not checked for null.
            if (!IoC.Get<IDataAccess>().FtaController.PasswordValidation(PinCode ?? string.Empty))
            {
                ErrorMessage = ERROR_WRONG_PIN_CODE;
                // Clearing the entry makes the user type the whole PIN again after a miss.
                PinCode = string.Empty;
                return;
            }
            ErrorMessage = string.Empty;
        }
    }
}
