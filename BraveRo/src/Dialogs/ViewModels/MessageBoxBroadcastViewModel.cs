/*
 * Asks the user to type a serial number that must equal the device serial given to the constructor
 * before Yes is accepted. Validation through IDataErrorInfo stays silent until the first Yes
 * press. From then on the indexer reports a mismatch for SerialNumber, and Yes keeps the dialog
 * open, while the inherited No command closes it with Result No.
 */
using System.ComponentModel;
using System.Windows;

namespace BraveRo.Dialogs.ViewModels
{
    public class MessageBoxBroadcastViewModel : MessageBoxViewModel, IDataErrorInfo
    {
        /// <summary>
        /// Compared with string.Equals, which is ordinal and case-sensitive, so typing "ab12"
        /// against "AB12" counts as a mismatch.
        /// </summary>
        private readonly string _deviceSerialNumber;

        private string _serialNumber;
        private bool _beginValidation;

        public MessageBoxBroadcastViewModel(string serialNumber)
        {
            _deviceSerialNumber = serialNumber;
            Result = MessageBoxResult.None;
        }

        public string SerialNumber
        {
            get
            {
                return _serialNumber;
            }

            set
            {
                _serialNumber = value;
                NotifyOfPropertyChange(() => SerialNumber);
            }
        }

        private bool ValidationEnabled
        {
            get
            {
                return _beginValidation;
            }

            set
            {
                _beginValidation = value;
                // Raising a change for SerialNumber makes the binding query the indexer again, so
                // the error appears on the first Yes even if the text was never edited.
                if (_beginValidation)
                {
                    NotifyOfPropertyChange(() => SerialNumber);
                }
            }
        }

        internal bool IsErrorOnPage
        {
            get
            {
                if (_deviceSerialNumber.Equals(SerialNumber) == false)
                {
                    return true;
                }

                return false;
            }
        }

        public System.Windows.Input.ICommand YesCommand
        {
            get
            {
                return LogoFX.Infra.ActionCommand.When(() => IsYesEnabled).Do(Yes);
            }
        }

        private void Yes()
        {
            // Switched on before the check so that a failed attempt also shows the message;
            // nothing ever switches it back off.
            ValidationEnabled = true;

            if (IsErrorOnPage)
            {
                return;
            }

            Result = MessageBoxResult.Yes;
            TryClose();
        }

        public string this[string columnName]
        {
            get
            {
                // Until the first Yes press every column reports no error, so the empty field is
                // not flagged while the user is still typing.
                if (ValidationEnabled == false)
                {
                    return string.Empty;
                }

                string result = string.Empty;
                if (columnName == "SerialNumber")
                {
                    if (_deviceSerialNumber.Equals(SerialNumber) == false)
                    {
                        result = "Inserted Serial Number not match the device Serial Number";
                    }
                }

                return result;
            }
        }

        public string Error
        {
            get
            {
                return string.Empty;
            }
        }
    }
}
