/*
 * Lets a user view, edit and clear the SysLog server IPv4 address held on a device.
 * SysLogConfigurationViewModel opens EditSysLogDialogViewModel modally with the current address.
 * If the dialog sets IsUpdateRequired, the new address is staged as a device attribute and a set
 * request is sent. The pending value waits in _newIpAddress and is copied into
 * SysLogserverIpAddress only by the callback, once the device answers with no SNMP error. Clearing
 * takes the same path with the default address after a Yes/No confirmation.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels.Pages
{
    public class SysLogConfigurationViewModel : ObjectViewModel
    {
        #region Constants
        private const string ARE_YOU_SURE = "Are you sure you want to clear SysLog server IP Address?";
        private const string FEATURE_NAME = "SysLog";

        /// <summary>
        /// The value that means no server is set. SysLogserverIpAddress compares against it to
        /// enable or disable the clear command, and clearing writes it back to the device.
        /// </summary>
        private const string DEFAULT_SYS_LOG_IP_ADDRESS = "0.0.0.0";
        #endregion

        #region Fields

        private IDevice _device;
        private string _sysLogserverIpAddress;
        /// <summary>
        /// Holds the address sent in the latest set request until SetSysLogIpAddressCallback
        /// confirms it. Both the edit path and the clear path write it before sending.
        /// </summary>
        private string _newIpAddress;
        private bool _isClearSysLogserverIpAddressEnabled;
        #endregion

        #region Properties
        public string SysLogserverIpAddress
        {
            get
            {
                return _sysLogserverIpAddress;
            }
            set
            {
                _sysLogserverIpAddress = value;
                // The clear command is enabled only when the address differs from the default, so
                // an already cleared server cannot be cleared again.
                IsClearSysLogserverIpAddressEnabled = !_sysLogserverIpAddress.Equals(DEFAULT_SYS_LOG_IP_ADDRESS);
                NotifyOfPropertyChange(() => SysLogserverIpAddress);
            }
        }

        public ICommand ClearSysLogserverIpAddressCommand
        {
            // Each read of the property builds a new command object bound to
            // ClearIpAddressRequest.
            get { return ActionCommand.Do(ClearIpAddressRequest); }
        }

        public bool IsClearSysLogserverIpAddressEnabled
        {
            get
            {
                return _isClearSysLogserverIpAddressEnabled;
            }
            set
            {
                _isClearSysLogserverIpAddressEnabled = value;
                NotifyOfPropertyChange(() => IsClearSysLogserverIpAddressEnabled);
            }
        }

        public ICommand ConfigureSysLogserverIpAddressCommand
        {
            get { return ActionCommand.Do(ShowEditSysLogIpDialog); }
        }
        #endregion

        #region Constructor

        public SysLogConfigurationViewModel(IDevice device)
        {
            _device = device;
        }

        #endregion

        #region Private Methods

        private void ShowEditSysLogIpDialog()
        {
            var editSysLog = new EditSysLogDialogViewModel(SysLogserverIpAddress);
            // ShowDialog blocks until the dialog closes, so IsUpdateRequired is read only after
            // the user has pressed OK or Cancel.
            IoC.Get<IWindowManager>().ShowDialog(editSysLog);

            if (editSysLog.IsUpdateRequired)
            {
                _newIpAddress = editSysLog.IpAddress;

                // The attribute is staged before SetDataRequest is issued, the same order the
                // clear path uses. The device's answer arrives in SetSysLogIpAddressCallback.
                _device.SetAttributeData(MibAttributes.SyslogServerIp, editSysLog.IpAddress);

                _device.SetDataRequest(BLConsts.eMPBLInterrupts.SetDataMultiStepFinished, SetSysLogIpAddressCallback);
            }
        }

        private void SetSysLogIpAddressCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            // A null event, a null response or any SNMP error status counts as a failure. The
            // shown address is then left as it was, so the view keeps the last confirmed value.
            if (ev == null || ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.noError)
            {
                MessageBoxViewModel.Show(GlobalResource.OperationFailed, DisplayName, MessageBoxButton.OK);

                return;
            }

            // Going through the setter also refreshes the clear command's state. For example,
            // after a clear the value equals the default and the command turns off.
            SysLogserverIpAddress = _newIpAddress;
        }

        private void ClearIpAddressRequest()
        {
            // Only an explicit No stops the clear; any other result goes on to send the default
            // address.
            if (MessageBoxResult.No == MessageBoxViewModel.Show(ARE_YOU_SURE, FEATURE_NAME, MessageBoxButton.YesNo, MessageBoxImage.Question))
            {
                return;
            }

            _newIpAddress = DEFAULT_SYS_LOG_IP_ADDRESS;

            _device.SetAttributeData(MibAttributes.SyslogServerIp, DEFAULT_SYS_LOG_IP_ADDRESS);
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.SetDataMultiStepFinished, SetSysLogIpAddressCallback);
        }
        #endregion
    }


    /// <summary>
    /// Edits a single address string and reports through IsUpdateRequired whether the caller should
    /// send it. It never contacts the device itself.
    /// </summary>
    public class EditSysLogDialogViewModel : Screen
    {
        #region Constants
        private const string FEATURE_NAME = "Edit SysLog IP Address";
        #endregion

        #region Fields
        private string _errorMessage;
        private string _ipAddress;
        /// <summary>
        /// The address the dialog opened with. PerformApply uses it to close without validating or
        /// updating when nothing changed.
        /// </summary>
        private readonly string _initialIpAddress;
        #endregion

        #region Properties
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set
            {
                _errorMessage = value;
                NotifyOfPropertyChange(() => ErrorMessage);
            }
        }
        /// <summary>
        /// Stays false unless PerformApply accepted a changed, valid address. The caller reads it
        /// after the modal dialog closes.
        /// </summary>
        public bool IsUpdateRequired { get; set; }

        public string IpAddress
        {
            get { return _ipAddress; }
            set
            {
                _ipAddress = value;
                NotifyOfPropertyChange(() => IpAddress);
                // Any edit wipes the previous validation message, so an error shows only until the
                // user types again.
                ClearErrors();
            }
        }
        #endregion

        #region Commands
        public ICommand OkCommand
        {
            get { return ActionCommand.Do(PerformApply); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(CloseDialog); }
        }
        #endregion

        #region Constructor
        public EditSysLogDialogViewModel(string ipAddress)
        {
            _initialIpAddress = ipAddress;
            // Assigns the field directly rather than the property, so no change notification or
            // error clearing runs during construction.
            _ipAddress = ipAddress;
        }
        #endregion

        #region Protected Methods
        protected override void OnActivate()
        {
            DisplayName = FEATURE_NAME;

            base.OnActivate();
        }
        #endregion

        #region Private Methods
        private void PerformApply()
        {
            // An unchanged, non-empty address closes with no update. An empty initial address
            // always goes through validation, which rejects empty input.
            if (!string.IsNullOrEmpty(_initialIpAddress) && _initialIpAddress.Equals(_ipAddress))
            {
                CloseDialog();
                return;
            }

            if (!ValidateInput())
            {
                return;
            }

            IsUpdateRequired = true;

            CloseDialog();
        }

        private bool ValidateInput()
        {
            if (string.IsNullOrEmpty(IpAddress))
            {
                ErrorMessage = "IP Address can not be empty";
                return false;
            }

            IPAddress parsedAddress;
            if (!IPAddress.TryParse(IpAddress, out parsedAddress) || !IpAddress.Equals(parsedAddress.ToString()))
            {
                ErrorMessage = "IP format is invalid";
                return false;
            }

            // TryParse also accepts IPv6 text, so IPv6 addresses are rejected here by their
            // address family.
            if (parsedAddress.AddressFamily == AddressFamily.InterNetworkV6)
            {
                ErrorMessage = "IPv6 not supported";
                return false;
            }
            return true;
        }

        private void ClearErrors()
        {
            ErrorMessage = string.Empty;
        }

        private void CloseDialog()
        {
            // TryClose ends the caller's blocking ShowDialog call.
            TryClose();
        }
        #endregion
    }
}
