/*
 * Drives the dialog that edits one SNMP user slot on a device, or the admin slot when it is opened
 * with an alternative password. The constructors fill the bound properties from an ISnmpUser2 or
 * from a supplied password. The view reads field errors through the IDataErrorInfo indexer and
 * IsErrorOnPage. OkCommand runs ApplyChanges, which queues only the changed attributes on the
 * device and sends them in one SetDataRequest; on success the callback copies the new values into
 * the shared user list or into IRuntimeSettings and closes the screen. Editing UserName, either
 * password field or CurrentAdminPassword switches the form into new-password mode, where a
 * password and a matching confirmation are required.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using BraveRo;
using BraveRo.Dialogs.ViewModels;
using IDevice = WmuxDALIntefaces.IDevice;

namespace PelveTro.Dialogs.ViewModels
{
    internal class EditSnmpUserViewModel : Screen, IDataErrorInfo, IHaveHelpId, IEditSnmpUserViewModel
    {
        #region Private Members

        /// <summary>
        /// Masked value written into the cached user entry after a successful save, in place of the
        /// password that was sent.
        /// </summary>
        private const string GENERAL_PASSWORD = "*********";
        /// <summary>
        /// While false, the indexer reports no errors, so fields stay unmarked until validation is
        /// turned on.
        /// </summary>
        private bool _validationEnabled;
        private readonly IDevice _device;
        /// <summary>
        /// Snapshot of the user as opened; ApplyChanges compares against it to decide which
        /// attributes to send, and its Index selects the device slot.
        /// </summary>
        private readonly ISnmpUser2 _currentUser;
        /// <summary>
        /// List owned by the caller and indexed by slot number minus one; the success callback
        /// writes the new values into it in place.
        /// </summary>
        private readonly List<ISnmpUser2> _snmpUsers;
        private string _userName;
        private string _password;
        private string _passwordConfirm;
        private string _currentAdminPassword;
        private string _adminPassword;
        /// <summary>
        /// Set only by the forgotten-password flow; IsErrorOnPageForAdmin accepts
        /// CurrentAdminPassword when it equals this.
        /// </summary>
        private string _encryptedCurrentPassword;
        private int _index;
        private int _profileIntValue;
        private string _profileStringValue;
        private readonly IList<string> _snmpV3UserProfiles;
        private bool _isExistingUser;
        private bool _isAdmin;
        /// <summary>
        /// True only for the constructor that takes a password; that path has no user list and
        /// stores its results in IRuntimeSettings instead.
        /// </summary>
        private readonly bool _isUsingAlternativePassword;

        #endregion

        #region Public Members

        public IDevice Device { get { return _device; } }

        /// <summary>
        /// Gates ApplyChanges, and any true result keeps the dialog open. For an existing user only
        /// the name is checked. In new-password mode both fields must be present, each must pass
        /// PasswordValidation with a minimum of 8, and they must match; an admin must also pass
        /// IsErrorOnPageForAdmin.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                var errorMsg = string.Empty;

                // User Name
                if (string.IsNullOrEmpty(UserName) || !UIMethods.UserNameValidation(UserName, out errorMsg))
                    return true;

                // Create new user
                if (!IsExistingUser && string.IsNullOrEmpty(Password)) return true;
                if (!IsExistingUser && string.IsNullOrEmpty(ConfirmPassword)) return true;
                if (!IsExistingUser && !UIMethods.PasswordValidation(Password, out errorMsg, 8)) return true;
                if (!IsExistingUser && !UIMethods.PasswordValidation(ConfirmPassword, out errorMsg, 8)) return true;
                if (!IsExistingUser && !Password.Equals(ConfirmPassword)) return true;

                if (!IsExistingUser && IsAdmin)
                    if (IsErrorOnPageForAdmin) return true;

                return false;
            }
        }
        public bool ValidationEnabled
        {
            get { return _validationEnabled; }
            // Turning validation on raises change notifications for UserName and Password, so
            // bound views re-query the indexer and show errors at once.
            set
            {
                _validationEnabled = value;
                if (_validationEnabled)
                {
                    NotifyOfPropertyChange(() => UserName);
                    NotifyOfPropertyChange(() => Password);
                }
            }
        }
        /// <summary>
        /// True when the name or profile differs from the opened user, or when new-password mode
        /// has both password fields filled. Because &amp;&amp; binds tighter than ||, the password
        /// clause counts only when IsExistingUser is false. For example, keeping the same name with
        /// no profile change and no passwords gives false, and OK just closes.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                bool isDirty = !UserName.Equals(_currentUser.UserName) ||
                               ProfileIntValue != _currentUser.ProfileAttrValue ||
                               !IsExistingUser && !string.IsNullOrEmpty(Password) && !string.IsNullOrEmpty(ConfirmPassword);

                return isDirty;
            }
        }
        public string UserName
        {
            get { return _userName; }
            // Any edit here drops IsExistingUser, which makes the password fields required; Init
            // and the second constructor set _isExistingUser directly afterwards, so their own
            // initial assignments don't leave the form in that mode.
            set
            {
                _userName = value;
                IsExistingUser = false;
                NotifyOfPropertyChange(() => UserName);
                NotifyOfPropertyChange(() => IsExistingUser);
            }
        }
        public string Password
        {
            get { return _password; }
            set
            {
                _password = value;
                IsExistingUser = false;
                NotifyOfPropertyChange(() => Password);
                NotifyOfPropertyChange(() => IsExistingUser);
            }
        }
        /// <summary>
        /// UpdateForgottenPassword also sets this after the recovery dialog, which likewise
        /// switches the form to new-password mode.
        /// </summary>
        public string CurrentAdminPassword
        {
            get { return _currentAdminPassword; }
            set
            {
                _currentAdminPassword = value;
                IsExistingUser = false;
                NotifyOfPropertyChange(() => CurrentAdminPassword);
                NotifyOfPropertyChange(() => IsExistingUser);
            }
        }
        /// <summary>
        /// Slot number read from the user; ApplyChanges addresses the device with
        /// _currentUser.Index, not with this property.
        /// </summary>
        public int Index
        {
            get { return _index; }
            set
            {
                _index = value;
                NotifyOfPropertyChange(() => Index);
            }
        }
        public string ConfirmPassword
        {
            get { return _passwordConfirm; }
            set
            {
                _passwordConfirm = value;
                IsExistingUser = false;
                NotifyOfPropertyChange(() => ConfirmPassword);
                NotifyOfPropertyChange(() => IsExistingUser);
            }
        }
        public int ProfileIntValue
        {
            get { return _profileIntValue; }
            set
            {
                _profileIntValue = value;
                NotifyOfPropertyChange(() => ProfileIntValue);
            }
        }
        public string ProfileStringValue
        {
            get { return _profileStringValue; }
            // Setting the label also overwrites ProfileIntValue with the number
            // GetProfileIntValueFromString returns for it, so the label decides the profile that
            // is sent to the device.
            set
            {
                _profileStringValue = value;

                int intProfile = SnmpUserNew.GetProfileIntValueFromString(_profileStringValue);
                ProfileIntValue = intProfile;

                NotifyOfPropertyChange(() => ProfileStringValue);
            }
        }
        /// <summary>
        /// Choices for the profile selector, fixed at construction.
        /// </summary>
        public IList<string> SnmpV3UserProfiles { get { return _snmpV3UserProfiles; } }
        /// <summary>
        /// Also raises ToShowPasswordTooltip, because that value depends on this flag.
        /// </summary>
        public bool IsExistingUser
        {
            get { return _isExistingUser; }
            set
            {
                _isExistingUser = value;
                NotifyOfPropertyChange(() => IsExistingUser);
                NotifyOfPropertyChange(() => ToShowPasswordTooltip);
            }
        }
        /// <summary>
        /// True for an existing user whose name is one of the names IsReservedUserName treats as
        /// reserved.
        /// </summary>
        public bool ToShowPasswordTooltip
        {
            get
            {
                bool isReservedUserName = IsReservedUserName(UserName);
                return (IsExistingUser && isReservedUserName);
            }
        }
        public bool IsAdmin
        {
            get { return _isAdmin; }
            set
            {
                _isAdmin = value;
                NotifyOfPropertyChange(() => IsAdmin);
            }
        }
        /// <summary>
        /// An admin entry fails only when all of these hold: the name is "admin", a stored admin
        /// password exists, CurrentAdminPassword differs from it, and it also differs from the
        /// password recovered through the forgotten-password dialog, with null counting as
        /// different. An empty stored password therefore never blocks the page.
        /// </summary>
        public bool IsErrorOnPageForAdmin { get { return (UserName.Equals("admin") &&
                                                          !string.IsNullOrEmpty(_adminPassword) && !_adminPassword.Equals(CurrentAdminPassword) &&
                                                          (CurrentAdminPassword == null || !CurrentAdminPassword.Equals(_encryptedCurrentPassword))); } }
        /// <summary>
        /// Reserved names keep their profile fixed in the view.
        /// </summary>
        public bool IsProfileChangeEnabled { get { return !IsReservedUserName(UserName); } }
        #endregion

        #region Constructor

        /// <summary>
        /// Opens an existing or empty slot taken from the caller's list.
        /// </summary>
        public EditSnmpUserViewModel(IDevice device, ISnmpUser2 user, List<ISnmpUser2> snmpUsers)
        {
            _device = device;
            _currentUser = user;
            _snmpUsers = snmpUsers;

            DisplayName = "Edit User";

            Init(user);

            // Newer devices get role-style profiles. "Admin" is offered only to the admin user and
            // "Disabled" only to a slot that already has a name, so a blank slot cannot be given
            // the disabled choice.
            if (device.Support.NewSnmpUserManagementSupported)
            {
                _snmpV3UserProfiles = new List<string> { "Observer", "Installer", "Operator" };
                if (user.UserName == "admin")
                {
                    _snmpV3UserProfiles.Add("Admin");
                }
                if (!string.IsNullOrEmpty(user.UserName))
                {
                    _snmpV3UserProfiles.Add("Disabled");
                }
            }
            else
            {
                _snmpV3UserProfiles = new List<string> { "Disabled", "Read Only", "Read Write" };
            }
        }

        /// <summary>
        /// Builds an admin user in memory instead of reading one: slot 1 on older devices or slot 2
        /// when new user management is supported, profile 3, and the given password as the current
        /// admin password.
        /// </summary>
        public EditSnmpUserViewModel(IDevice device, string snmpPassword) 
        {
            _device = device;
            _isUsingAlternativePassword = true;
            _currentUser = new SnmpUserNew();

            DisplayName = "Edit User";

            _currentUser.UserName = UserName = "admin";
            Index = 1;
            _currentUser.Index = 1;
            if (device.Support.NewSnmpUserManagementSupported)
            {
                Index = 2;
                _currentUser.Index = 2;
            }
            CurrentAdminPassword = snmpPassword; 
            Password = string.Empty;
            ConfirmPassword = string.Empty;
            _currentUser.ProfileAttrValue = ProfileIntValue = 3; // "Read Write"
            // Set after the property assignments above, because each of those setters resets the
            // flag to false.
            _isExistingUser = true;
            // Stored admin password used by IsErrorOnPageForAdmin and ConfirmCurrentAdminPassword.
            _adminPassword = IoC.Get<IRuntimeSettings>().SnmpPassword;
            ValidationEnabled = true;

            // This path always offers the legacy profile names, whatever the device supports.
            _snmpV3UserProfiles = new List<string> { "Disabled", "Read Only", "Read Write" };
        }

        #endregion

        #region Commands

        public ICommand CancelCommand { get { return ActionCommand.Do(Cancel); } }
        public ICommand OkCommand { get { return ActionCommand.Do(ApplyChanges); } }

        public ICommand ForgotPasswordCommand
        {
            get
            {
                // The command can always run, and its argument is ignored.
                return ActionCommand<object>.When(big => true)
                .Do(val => PasswordFromDialog());
            }
        }
        #endregion

        #region Command Handlers

        /// <summary>
        /// Loads the bound fields from the user. A null name becomes empty so the later Equals
        /// calls on UserName have a string, and a non-empty name marks the slot as existing, which
        /// lifts the password requirement.
        /// </summary>
        private void Init(ISnmpUser2 user)
        {
            UserName = user.UserName ?? string.Empty;
            Index = user.Index;
            Password = string.Empty;
            ConfirmPassword = string.Empty;
            SetInitProfileValues(user);

            _isExistingUser = !UserName.IsNullOrEmpty();
            IsAdmin = UserName.Equals("admin");
            if (IsAdmin)
            {
                // Only admin needs the stored password, for the current-password checks.
                _adminPassword = IoC.Get<IRuntimeSettings>().SnmpPassword;
            }
            ValidationEnabled = true;
        }

        /// <summary>
        /// A zero profile means none is set, so the slot gets a default label: Observer for a
        /// new-version user and Read Only otherwise. The 2 assigned first is then replaced by the
        /// value the label converts to.
        /// </summary>
        private void SetInitProfileValues(ISnmpUser2 user)
        {
            if (user.ProfileAttrValue == 0)
            {
                var userNew = user as SnmpUserNew;
                if (userNew != null && userNew.IsNewVersion)
                {
                    ProfileIntValue = 2;
                    ProfileStringValue = "Observer";
                }
                else
                {
                    ProfileIntValue = 2;
                    ProfileStringValue = "Read Only";
                }
            }
            else
            {
                ProfileIntValue = user.ProfileAttrValue;
                ProfileStringValue = user.ProfileAttrStringValue;
            }
        }

        private void Cancel()
        {
            TryClose();
        }

        /// <summary>
        /// Checks run in order: page errors, then no change, then a duplicate name in another slot.
        /// Only changed attributes are queued with SetAttributeData and one SetDataRequest sends
        /// them; on failure the dialog stays open, and it closes only from the success callback.
        /// </summary>
        private void ApplyChanges()
        {
            ValidationEnabled = true;
            if (IsErrorOnPage) return;

            if (!IsDirty)
            {
                TryClose();
                return;
            }

            // Is UserName exist
            if (_snmpUsers != null && _snmpUsers.Any(user => user.UserName != null
                                                             && user.UserName.Equals(UserName) && user.Index != _currentUser.Index))
            {
                MessageBoxViewModel.Show("User Exists", DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            // User name
            if (!UserName.Equals(_currentUser.UserName))
            {
                _device.SetAttributeData(MibAttributes.SnmpUserName, UserName, _currentUser.Index);
            }

            // Password - Edit existing user cannot set password
            if (!IsExistingUser)
            {
                _device.SetAttributeData(MibAttributes.SnmpPassword, Password, _currentUser.Index);
            }

            // Profile
            if (!ProfileIntValue.Equals(_currentUser.ProfileAttrValue))
            {
                _device.SetAttributeData(MibAttributes.SnmpProfile, ProfileIntValue, _currentUser.Index);
            }

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.ELM_NO_INTERRUPT_NEEDED,
                ret =>
                {
                    if (ret == null || ret.Error != null)
                    {
                        MessageBoxViewModel.Show("Set User failed.", DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                        return;
                    }

                    // Slot numbers start at 1, so slot 3 updates list element 2.
                    if (!_isUsingAlternativePassword)
                    {
                        _snmpUsers[_currentUser.Index - 1].UserName = UserName;
                        _snmpUsers[_currentUser.Index - 1].Password = GENERAL_PASSWORD;
                        _snmpUsers[_currentUser.Index - 1].ProfileAttrValue = ProfileIntValue;
                        _snmpUsers[_currentUser.Index - 1].ProfileAttrStringValue = ProfileStringValue;
                        if (IsAdmin)
                        {
                            // Keeps the stored admin password in step with the one just sent to
                            // the device.
                            IoC.Get<IRuntimeSettings>().SnmpPassword = Password;
                        }
                    }
                    else
                    {
                        IoC.Get<IRuntimeSettings>().SnmpUserName = "admin";
                        IoC.Get<IRuntimeSettings>().SnmpPassword = Password;
                    }

                    TryClose();
                });
        }

        /// <summary>
        /// Asks for confirmation, then empties the name and sets the profile to Disabled at the
        /// given 1-based slot. The matching list entry at index minus one is cleared only after the
        /// device accepts the request.
        /// </summary>
        internal static void DeleteUser(int index, List<ISnmpUser2> snmpUsers, IDevice device)
        {
            if (MessageBoxViewModel.Show(GlobalResource.DeleteSnmpUserQuestion,
                                        "Delete User", MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
            {
                return;
            }

            device.SetAttributeData(MibAttributes.SnmpUserName, string.Empty, index);
            device.SetAttributeData(MibAttributes.SnmpProfile, (int)SnmpUserProfile.Disabled, index);

            device.SetDataRequest(BLConsts.eMPBLInterrupts.ELM_NO_INTERRUPT_NEEDED,
                ret =>
                {
                    if (ret == null || ret.Error != null)
                    {
                        MessageBoxViewModel.Show("Delete User failed.", "MessageBox", MessageBoxButton.OK, MessageBoxImage.None);
                        return;
                    }

                    snmpUsers[index - 1].UserName = string.Empty;
                    snmpUsers[index - 1].Password = string.Empty;
                    snmpUsers[index - 1].Profile = 0;
                    snmpUsers[index - 1].LastAccessTime = string.Empty;
                    snmpUsers[index - 1].ProfileAttrStringValue = string.Empty;
                });
        }

        /// <summary>
        /// Recovery is refused in Authentication and AuthenticationAndEncryption modes. Otherwise
        /// the recovery dialog runs modally, and only a successful result passes its alternative
        /// community to UpdateForgottenPassword.
        /// </summary>
        private void PasswordFromDialog()
        {
            if (BLConsts.SecurityMode.Authentication == _device.Security.SecurityMode || 
                BLConsts.SecurityMode.AuthenticationAndEncryption == _device.Security.SecurityMode)
            {
                MessageBoxViewModel.Show(GlobalResource.LinkPasswordWhenModeSecured,
                         "",
                         MessageBoxButton.OK,
                         MessageBoxImage.None);
                return;
            }

            var forgotCommunityViewModel = new ForgotCommunityViewModel(_device, true);
            IoC.Get<IWindowManager>().ShowDialog(forgotCommunityViewModel);

            if (!forgotCommunityViewModel.IsSuccessfull)
            {
                return;
            }

            UpdateForgottenPassword(forgotCommunityViewModel.AlternativeCommunity);
        }

        /// <summary>
        /// Stores the recovered value both as the current admin password and as the value
        /// IsErrorOnPageForAdmin accepts, so the admin check passes with it.
        /// </summary>
        private void UpdateForgottenPassword(string newPasswordStr)
        {
            try
            {
                _encryptedCurrentPassword = CurrentAdminPassword = newPasswordStr;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Null or empty is never reserved; the comparisons are case-sensitive, so "Admin" does not
        /// match.
        /// </summary>
        bool IsReservedUserName(string userName)
        {
            if (string.IsNullOrEmpty(userName))
                return false;

            return (userName.Equals("admin") || UserName.Equals("observer") ||
                UserName.Equals("installer") || UserName.Equals("operator"));
        }

        #endregion

        #region IDataErrorInfo Members

        /// <summary>
        /// No object-level error is reported; all errors are per field.
        /// </summary>
        public string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Returns the error text for one bound field. It is empty when validation is off or the
        /// field is not one of the four handled here. Password fields are skipped for an existing
        /// user, and CurrentAdminPassword is checked only in new-password mode.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled) return string.Empty;

                string errorMsg = string.Empty;

                switch (columnName)
                {
                    case "UserName":
                        {
                            UIMethods.UserNameValidation(UserName, out errorMsg);
                            break;
                        }
                    case "Password":
                        {
                            if (IsExistingUser) break;
                            UIMethods.PasswordValidation(Password, out errorMsg, 8);
                            break;
                        }
                    case "ConfirmPassword":
                        {
                            if (IsExistingUser) break;

                            // ConfirmPasswordValidation resets errorMsg, so the message shown is
                            // the confirmation's own: empty, bad characters, or not matching
                            // Password.
                            UIMethods.PasswordValidation(ConfirmPassword, out errorMsg, 8);
                            ConfirmPasswordValidation(ConfirmPassword, out errorMsg);
                            break;
                        }
                    case "CurrentAdminPassword":
                        {
                            if (!IsExistingUser)
                            {
                                ConfirmCurrentAdminPassword(CurrentAdminPassword, out errorMsg);
                            }
                            break;
                        }
                }

                return errorMsg;
            }
        }

        /// <summary>
        /// Returns false with a message at the first check that fails.
        /// </summary>
        private bool ConfirmPasswordValidation(string confirmPassword, out string errorMsg)
        {
            errorMsg = string.Empty;
            if (string.IsNullOrEmpty(confirmPassword))
            {
                errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                return false;
            }

            if (!UiHelper.UnicodeCharsValidation(confirmPassword, ref errorMsg))
            {
                return false;
            }

            if (!confirmPassword.Equals(Password))
            {
                errorMsg = GlobalResource.genMsg_WmuxPasswordNotMatch;
                return false;
            }

            return true;
        }
        /// <summary>
        /// Accepts the value when it equals the encrypted device Ethernet MAC address (an empty
        /// string when the MAC is null) or the stored admin password; otherwise it sets the
        /// incorrect-password message.
        /// </summary>
        private bool ConfirmCurrentAdminPassword(string currentAdminPassword, out string errorMsg)
        {
            errorMsg = string.Empty;
            if (string.IsNullOrEmpty(currentAdminPassword))
            {
                errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                return false;
            }

            string macAddress = _device.Product.EthMacAddress ?? string.Empty;
            if (CurrentAdminPassword.Equals(CAESCrypto.EncryptString(macAddress)))
            {
                return true;
            }

            if (!currentAdminPassword.Equals(_adminPassword))
            {
                errorMsg = GlobalResource.CurrentSnmpAdminPasswordIncorrect;
                return false;
            }

            return true;
        }

        #endregion

        #region IHaveHelpID Members

        /// <summary>
        /// The full type name serves as the help identifier.
        /// </summary>
        public string HelpID
        {
            get { return this.GetType().ToString(); }
        }

        #endregion
    }
}
