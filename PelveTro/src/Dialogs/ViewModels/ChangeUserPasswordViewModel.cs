/*
 * Dialog view model that checks and replaces a stored password for one user type, reading and
 * writing it under a current-user registry key built from the configured company name and the
 * manager name with spaces removed. The base class drives the flow: CheckCurrentPassword validates
 * the entered current password, and OnOkPressed saves NewPassword once the page has no validation
 * errors. Installer passwords are kept in the InstPsw value through CAESCrypto; any other user
 * type uses the password value as entered. Registry and crypto failures are logged rather than
 * propagated.
 */
using Caliburn.Micro;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("ChangePasswordView")]
    class ChangeUserPasswordViewModel : ChangePasswordBaseViewModel
    {
        private readonly GlobalConsts.eUserType _userType;

        private readonly IRuntimeSettings _settings;

        public ChangeUserPasswordViewModel(GlobalConsts.eUserType userType)
        {
            _userType = userType;
            _settings = IoC.Get<IRuntimeSettings>();
            MinSize = 5;
        }

        protected override void OnOkPressed()
        {
            try
            {
                // Both flags are raised before IsErrorOnPage is read; the finally block clears
                // _okPressed on every exit path, including the early return and a thrown
                // exception.
                _okPressed = true;
                ValidationEnabled = true;

                if (IsErrorOnPage)
                {
                    _okPressed = false;
                    return;
                }

                if (_userType == GlobalConsts.eUserType.Installer)
                {
                    // OpenSubKey returns null when a key in the chain is absent, so the next call
                    // throws; the catch logs it and TryClose is skipped, leaving the dialog open.
                    RegistryKey psw =
                        Registry.CurrentUser.OpenSubKey("SOFTWARE", true)
                            .OpenSubKey(_settings.CompanyName, true)
                            .OpenSubKey(_settings.ManagerName.Replace(" ", ""), true);
                    psw.SetValue("InstPsw", CAESCrypto.EncryptString(NewPassword));
                }
                else
                {
                    RegistryKey psw =
                        Registry.CurrentUser.OpenSubKey("SOFTWARE", true)
                            .OpenSubKey(_settings.CompanyName, true)
                            .OpenSubKey(_settings.ManagerName.Replace(" ", ""), true);
                    psw.SetValue("password", NewPassword);
                }

                TryClose();
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                _okPressed = false;
            }
        }

        protected override bool CheckCurrentPassword(out string errorMsg)
        {
            var passwordCorrect = false;
            errorMsg = string.Empty;
            string password = string.Empty;
            try
            {
                if (_userType == GlobalConsts.eUserType.Installer)
                {
                    // Keys are opened read-only here; a missing key throws inside the try, and the
                    // method then reports the old-password error and returns false.
                    RegistryKey psw =
                        Registry.CurrentUser.OpenSubKey("SOFTWARE", false)
                            .OpenSubKey(_settings.CompanyName, false)
                            .OpenSubKey(_settings.ManagerName.Replace(" ", "").Trim(), false);
                    // When InstPsw is absent, GetValue returns the empty default, which is still
                    // passed to DecryptString.
                    object pswObj = psw.GetValue("InstPsw", "");
                    if (pswObj != null)
                    {
                        password = CAESCrypto.DecryptString(pswObj.ToString());
                    }
                }
                else
                {
                    RegistryKey psw =
                        Registry.CurrentUser.OpenSubKey("SOFTWARE", false)
                            .OpenSubKey(_settings.CompanyName, false)
                            .OpenSubKey(_settings.ManagerName.Replace(" ", "").Trim(), false);
                    password = psw.GetValue("password", "admin").ToString();
                }

                // String.Equals here is an ordinal, case-sensitive comparison; a mismatch fills
                // errorMsg for the caller to show.
                if (!CurrentPassword.Equals(password))
                {
                    errorMsg = GlobalResource.genMsg_WmuxPaswordOld;
                }
                else
                {
                    passwordCorrect = true;
                }
                return passwordCorrect;
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                errorMsg = GlobalResource.genMsg_WmuxPaswordOld;
                return false;
            }
        }
    }
}
