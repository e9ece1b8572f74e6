/*
 * Asks the user to confirm restoring a device to factory defaults and encodes the chosen options
 * into RestoreOption for the caller. If the device supports a licenses table, activation requests
 * the license count and shows the keep-licenses choice only when some licenses exist. When the
 * runtime address is the broadcast address, the user must type the device's serial number, and Yes
 * is refused until it matches. The caller reads IsAborted after the dialog closes: it becomes
 * false only through a successful Yes.
 */
using System.ComponentModel;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    class RestoreToDefaultsViewModel : Screen, IDataErrorInfo
    {
        private bool m_defaultIpState;
        private string _serialNumber;
        private bool _beginValidation;
        private readonly string _deviceSerialNumber;
        private bool _keepLicenses;
        private IDevice _device;
        private bool _isKeepLicensesVisible;
        private bool _isBusy;

        /// <summary>
        /// With license support, the tens digit is 1 for default IP and 2 otherwise, and the units
        /// digit is 1 to keep licenses and 2 otherwise. Without license support the value is just 1
        /// or 2 for the IP choice.
        /// </summary>
        public int RestoreOption { get; set; }

        public bool IsAborted { get; set; }

        public bool DefaultIpState
        {
            get { return m_defaultIpState; }
            set
            {
                m_defaultIpState = value;
                SetRestoreOption();
            }
        }

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        public bool KeepLicenses
        {
            get { return _keepLicenses; }
            set
            {
                _keepLicenses = value;
                SetRestoreOption();
            }
        }

        public string WindowTitle { get; set; }

        public bool IsBroadcast { get; private set; }

        public string SerialNumber
        {
            get { return _serialNumber; }
            set
            {
                _serialNumber = value;
                NotifyOfPropertyChange(() => SerialNumber);
            }
        }

        private bool ValidationEnabled
        {
            get { return _beginValidation; }
            set
            {
                _beginValidation = value;
                if (_beginValidation)
                    NotifyOfPropertyChange(() => SerialNumber);
            }
        }

        internal bool IsErrorOnPage
        {
            get
            {
                // Only in broadcast mode must the typed serial number match the device's exactly;
                // case counts.
                if (IsBroadcast && !_deviceSerialNumber.Equals(SerialNumber))
                    return true;

                return false;
            }
        }

        public bool IsKeepLicensesVisible
        {
            get { return _isKeepLicensesVisible; }
            set
            {
                _isKeepLicensesVisible = value;
                NotifyOfPropertyChange(() => IsKeepLicensesVisible);
            }
        }

        public ICommand YesCommand
        {
            get
            {
                return ActionCommand.Do(() => Ok());
            }
        }

        public ICommand NoCommand
        {
            get
            {
                return ActionCommand.Do(
                    () =>
                    {
                        IsAborted = true;
                        Cancel();
                    });
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(
                    () =>
                    {
                        IsAborted = true;
                        Cancel();
                    });
            }
        }

        public RestoreToDefaultsViewModel(IDevice device)
        {
            // _device must be set first, because the DefaultIpState and KeepLicenses setters call
            // SetRestoreOption, which reads _device.Support.
            _device = device;
            _deviceSerialNumber = device.Product.SerialNumber;
            DefaultIpState = false;
            // The dialog counts as aborted until Yes succeeds, so closing it any other way also
            // reports an abort.
            IsAborted = true;
            // With the broadcast address, the serial number confirmation is required before
            // restoring.
            IsBroadcast = IoC.Get<IRuntimeSettings>().IpAddress.Equals("255.255.255.255");
            WindowTitle = "Restore to Factory Defaults";
            // The starting options are no default IP and keep licenses. That gives RestoreOption
            // 21 with license support and 2 without.
            KeepLicenses = true;
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            if (_device.Support.LicensesTableSupported)
            {
                // IsBusy stays true until NumOfLicensesCallback clears it, on both success and
                // failure.
                IsBusy = true;
                _device.GetDataRequest(BLConsts.eMPBLInterrupts.NUM_OF_LICENSES, NumOfLicensesCallback, 0);
            }
        }

        private void Cancel()
        {
            TryClose();
        }

        private void Ok()
        {
            // Turning validation on re-raises SerialNumber, so the binding queries the indexer and
            // shows any mismatch. A mismatch keeps the dialog open.
            ValidationEnabled = true;
            if (IsErrorOnPage)
                return;

            IsAborted = false;
            Cancel();
        }

        private void SetRestoreOption()
        {
            if (_device.Support.LicensesTableSupported)
            {
                // With default IP on and keep licenses on, this gives 10 + 1 = 11. With both off
                // it gives 20 + 2 = 22.
                var isDefaultIp = (m_defaultIpState) ? 10 : 20;
                var isKeepLicensesSelected = (_keepLicenses) ? 1 : 2;

                RestoreOption = isDefaultIp + isKeepLicensesSelected;
            }
            else
            {
                RestoreOption = (m_defaultIpState) ? 1 : 2;
            }
        }

        internal void NumOfLicensesCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null || e.Responce == null || e.Responce.DataObject == null)
            {
                IsBusy = false;
                return;
            }

            // The keep-licenses choice appears only when the device reports at least one license.
            // A failed request leaves it hidden.
            if ((int)e.Responce.DataObject > 0)
            {
                IsKeepLicensesVisible = true;
            }

            IsBusy = false;
        }

        #region IDataErrorInfo Members

        public string this[string columnName]
        {
            get
            {
                // No error shows until the first Yes, so the empty serial field is not flagged
                // while the user is still typing.
                if (!ValidationEnabled)
                    return string.Empty;

                string error = string.Empty;
                if (columnName == "SerialNumber" &&
                    IsBroadcast &&
                    !_deviceSerialNumber.Equals(SerialNumber))
                {
                    error = "Inserted Serial Number not match the device Serial Number";
                }
                return error;
            }
        }

        public string Error
        {
            get
            {
                return string.Empty;
            }
        }

        #endregion
    }
}
