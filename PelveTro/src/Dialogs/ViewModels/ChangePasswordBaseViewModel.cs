/*
 * Holds the current, new and confirmation password text for a change-password dialog and reports a
 * message for each field through IDataErrorInfo, where an empty message means valid. Errors stay
 * hidden until OK is first pressed. OnOkPressed sets _okPressed and turns on ValidationEnabled,
 * which re-raises the three field notifications so bound views query the indexer again.
 * IsErrorOnPage then runs the same indexer for each field to decide whether to close. The
 * stored-password check runs only while _okPressed is set, so later live validation covers format
 * and matching only. Subclasses set MinSize and may override OnOkPressed and CheckCurrentPassword.
 */
using Caliburn.Micro;
using LogoFX.Infra;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media.Imaging;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    internal class ChangePasswordBaseViewModel : Screen,  IDataErrorInfo
    {
        #region fields
        protected string _passwordNew;
        protected string _passwordConfirm;
        protected string _currentPassword;
        protected bool _okPressed;
        /// <summary>
        /// Reset and set on each indexer call, and only used to decide whether the message is
        /// traced; IsErrorOnPage recomputes its answer from the indexer instead of reading this
        /// field.
        /// </summary>
        protected bool _isErrorOnPage;
        /// <summary>
        /// Backs ValidationEnabled; while it is false the indexer returns an empty message for
        /// every field.
        /// </summary>
        protected bool _beginValidation;
        /// <summary>
        /// Stays 0 unless a subclass sets it, and then only the empty check limits length.
        /// </summary>
        protected int MinSize;
        #endregion

        #region Properties
        public string CurrentPassword
        {
            get { return _currentPassword; }
            set
            {
                _currentPassword = value;
                NotifyOfPropertyChange(() => CurrentPassword);
            }
        }

        public string NewPassword
        {
            get { return _passwordNew; }
            set
            {
                _passwordNew = value;
                NotifyOfPropertyChange(() => NewPassword);
            }
        }

        public string ConfirmPassword
        {
            get { return _passwordConfirm; }
            set
            {
                _passwordConfirm = value;
                NotifyOfPropertyChange(() => ConfirmPassword);
            }
        }

        /// <summary>
        /// Turning validation on raises notifications for all three fields, so text typed before OK
        /// is re-validated and its errors appear; turning it off raises nothing.
        /// </summary>
        internal bool ValidationEnabled
        {
            get { return _beginValidation; }
            set
            {
                _beginValidation = value;
                if (_beginValidation)
                {
                    NotifyOfPropertyChange(() => CurrentPassword);
                    NotifyOfPropertyChange(() => NewPassword);
                    NotifyOfPropertyChange(() => ConfirmPassword);
                }
            }
        }

        /// <summary>
        /// Builds a new bitmap from the system warning icon on every read.
        /// </summary>
        public BitmapSource ImageToDisplay
        {
            get
            {
                return
                    Imaging.CreateBitmapSourceFromHIcon(System.Drawing.SystemIcons.Warning.Handle, Int32Rect.Empty,
                                                        BitmapSizeOptions.FromEmptyOptions());
            }
        }

        /// <summary>
        /// Queries the indexer for NewPassword, ConfirmPassword and then CurrentPassword, and
        /// returns true at the first non-empty message; while ValidationEnabled is false every
        /// message is empty, so this is false.
        /// </summary>
        internal bool IsErrorOnPage
        {
            get
            {
                if (!this["NewPassword"].Equals(String.Empty))
                {
                    return true;
                }
                if (!this["ConfirmPassword"].Equals(String.Empty))
                {
                    return true;
                }
                if (!this["CurrentPassword"].Equals(String.Empty))
                {
                    return true;
                }
                return false;
            }
        }

        public ICommand OkCommand
        {
            get { return ActionCommand.Do(OnOkPressed); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }
        #endregion

        #region validation
        /// <summary>
        /// _okPressed is set before ValidationEnabled so that both the notifications and the
        /// IsErrorOnPage pass include the stored-password check. When an error is found the dialog
        /// stays open, and ValidationEnabled stays true so later edits are validated live. The
        /// finally block clears _okPressed on every path, including an exception, which is logged
        /// and not rethrown.
        /// </summary>
        protected virtual void OnOkPressed()
        {
            try
            {
                _okPressed = true;
                ValidationEnabled = true;
                if (IsErrorOnPage)
                {
                    _okPressed = false;
                    return;
                }
                TryClose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                _okPressed = false;
            }
        }

        /// <summary>
        /// Closes the dialog without running any validation.
        /// </summary>
        private void Cancel()
        {
            TryClose();
        }

        /// <summary>
        /// Called only from the indexer while _okPressed is set, and only after CurrentPassword has
        /// passed IsPasswordValid, so CurrentPassword is non-null here; returns false with the
        /// old-password message when the comparison fails.
        /// </summary>
        protected virtual bool CheckCurrentPassword(out string errorMsg)
        {

            bool ok = false;
            errorMsg = String.Empty;
            string databasePasswordOld = String.Empty;
            try
            {
                if (!(CurrentPassword.Equals(databasePasswordOld)))
                {
                    errorMsg = GlobalResource.genMsg_WmuxPaswordOld;
                }
                else
                {
                    ok = true;
                }
                return ok;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Applies three checks in order and reports only the first failure: null or empty, shorter
        /// than MinSize, then any of the characters ; space * @ ? | #. For example, with MinSize 8,
        /// "abc 12345" is long enough at 9 characters but fails on the space. An exception is
        /// traced and returns false with errorMsg still empty.
        /// </summary>
        private bool IsPasswordValid(string password, out string errorMsg)
        {
            errorMsg = String.Empty;
            try
            {
                if (String.IsNullOrEmpty(password))
                {
                    errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                    return false;
                }
                if (password.Length < MinSize)
                {
                    errorMsg = GlobalResource.frmLoginMsg_PasswordMinSize;
                    return false;
                }
                if (password.IndexOf(";", StringComparison.Ordinal) != -1 || password.IndexOf(" ", StringComparison.Ordinal) != -1 || password.IndexOf("*", StringComparison.Ordinal) != -1 || password.IndexOf("@", StringComparison.Ordinal) != -1 || password.IndexOf("?", StringComparison.Ordinal) != -1 || password.IndexOf("|", StringComparison.Ordinal) != -1 || password.IndexOf("#", StringComparison.Ordinal) != -1)
                {
                    errorMsg = GlobalResource.frmLoginMsg_InvalidChars;
                    return false;
                }
                errorMsg = String.Empty;
                return true;
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message + Environment.NewLine + ex.StackTrace);
                return false;
            }
        }
        #endregion

        #region IDataErrorInfo implementation
        /// <summary>
        /// There is no object-level error; every message comes per field from the indexer.
        /// </summary>
        public string Error
        {
            get { return String.Empty; }
        }

        /// <summary>
        /// Returns the error text for one bound property name; names that are not handled, and any
        /// call while validation is off, give an empty string.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                {
                    return String.Empty;
                }
                _isErrorOnPage = false;
                string errorMsg = String.Empty;
                switch (columnName)
                {
                    case "CurrentPassword":
                        if (!IsPasswordValid(CurrentPassword, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        else
                        {
                            // Outside OnOkPressed a well-formed current password counts as valid,
                            // because the stored-password comparison is skipped.
                            if (_okPressed && !CheckCurrentPassword(out errorMsg))
                            {
                                _isErrorOnPage = true;
                            }
                        }
                        break;

                    case "NewPassword":
                        if (!IsPasswordValid(NewPassword, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        break;

                    // The match with NewPassword is tested only after the confirmation passes its
                    // own checks, so a short confirmation shows the format message rather than a
                    // mismatch. The comparison is ordinal and case-sensitive, so "Secret123"
                    // against "secret123" fails.
                    case "ConfirmPassword":
                        if (!IsPasswordValid(ConfirmPassword, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        else
                        {
                            // was valid, need to check the strings
                            if (!ConfirmPassword.Equals(NewPassword))
                            {
                                errorMsg = GlobalConsts.WmuxPasswordNotMatch;
                                _isErrorOnPage = true;
                            }
                        }
                        break;
                }
                if (_isErrorOnPage)
                {
                    // Only failing fields are traced, with the message that is also returned to
                    // the view.
                    Trace.WriteLine("" + "ChangePasswordViewModel says: " + errorMsg);
                }
                return errorMsg;
            }
        }
        #endregion

        protected override void OnActivate()
        {
            base.OnActivate();
            // Sets the window title each time the screen is activated.
            DisplayName = "Change Password";
        }
    }
}
