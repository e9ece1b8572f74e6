/*
 * Edits one SNMP trap destination of a device in a dialog. It loads the fields from a TrapHosts
 * entry and checks IP, user and password both per field (IDataErrorInfo) and as a whole
 * (IsErrorOnPage, which also disables OK). On apply it writes only the changed attributes to the
 * device under the trap's Index, then sends one set request; its callback updates the shared
 * trapHosts list and closes the dialog. The static ClearHost resets a slot to its default values
 * through the same attribute-then-request sequence.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Dynamic;
using System.Linq;
using System.Net;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    class EditTrapDestinationViewModel : Screen, IDataErrorInfo, IHaveHelpId
    {
        /// <summary>
        /// When false, the indexer reports no errors, so the fields show no messages while Init is
        /// filling them.
        /// </summary>
        bool m_validationEnabled;
        IDevice _device;
        TrapHosts _currentTrap;
        List<TrapHosts> _trapHosts;
        string _ip;
        string _user;
        string _password;
        GlobalConsts.SnmpTrapMode _model;
        int _port;
		bool _isExistingTrap;
        List<ISnmpUser2> _snmpV3Users;

        public IDevice Device
        {
            get { return _device; }
        }

        public bool IsErrorOnPage
        {
            get
            {
                // Only the pass or fail result is used here; the error text is discarded.
                string stub;
                // Validate IP
                if (!IpValidation(Ip, out stub))
                {
                    return true;
                }

                if (Model == GlobalConsts.SnmpTrapMode.SNMP3_1)
                {
                    if (string.IsNullOrEmpty(User))
                    {
                        return true;
                    }

                    // An existing SNMPv3 trap keeps its stored password, which Init never loads,
                    // so an empty Password field is accepted until the user edits the user or
                    // password.
                    if (!IsExistingTrap && !PasswordValidation(Password, out stub))
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Returns true only when SNMPv3 is supported, the mode is SNMP3_1 and the entered user
        /// matches, by case-sensitive Equals, one of the passed SNMPv3 users; ApplyChanges then
        /// asks for confirmation.
        /// </summary>
        bool IsManagementUserUsed()
        {
            if (_snmpV3Users == null)
                return false;

            if ((!_device.Support.SnmpV3Supported) || (Model != GlobalConsts.SnmpTrapMode.SNMP3_1))
                return false;

            if (_snmpV3Users.Any(user => user.UserName.Equals(User)))
                return true;

            return false;
        }

        public bool ValidationEnabled
        {
            get { return m_validationEnabled; }
            set
            {
                m_validationEnabled = value;
                // Raising change events for the three validated properties makes the bindings
                // query the indexer again, so their errors appear as soon as validation is turned
                // on.
                if (m_validationEnabled)
                {
                    NotifyOfPropertyChange(()=> Ip);
                    NotifyOfPropertyChange(() => User);
                    NotifyOfPropertyChange(() => Password);
                }
            }
        }

        /// <summary>
        /// Compares the edited values with the trap the dialog was opened for; a password
        /// difference is ignored while IsExistingTrap is true, because the field was blanked on
        /// load.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                if (!Ip.Equals(_currentTrap.IP))
                {
                    return true;
                }
                
                // The stored port is a string, so it is parsed for each comparison; a non-numeric
                // value throws here.
                if (Port != int.Parse(_currentTrap.Port))
                {
                    return true;
                }

                if (_device.Support.SnmpV3Supported)
                {
                    if (Model != _currentTrap.Model)
                    {
                        return true;
                    }

                    if (!User.Equals(_currentTrap.User))
                    {
                        return true;
                    }

                    if (!Password.Equals(_currentTrap.Password) && !IsExistingTrap)
                    {
                        return true;
                    }
                }

                return false;
            }
        }
        public string Ip
        {
            get { return _ip;} 
            set
            {
                _ip = value;
                NotifyOfPropertyChange(() => Ip);
            } 
        }
        public int Port
        {
            get { return _port; }
            set
            {
                _port = value;
                NotifyOfPropertyChange(() => Port);
            }
        }
        public GlobalConsts.SnmpTrapMode Model
        {
            get { return _model; }
            set
            {
                _model = value;
                NotifyOfPropertyChange(() => Model);
                // IsExistingTrap depends on Model, so the view is told it may have changed too.
                NotifyOfPropertyChange(()=> IsExistingTrap);
            }
        }
        public string User
        {
            get { return _user; }
            set
            {
                _user = value;
                // Any assignment, even with the same text, drops the existing-trap state, so the
                // password becomes required again.
                IsExistingTrap = false;
                NotifyOfPropertyChange(() => User);
            }
        }
        public string Password 
        {
            get { return _password; }
            set
            {
                _password = value;
                // Same as for User: setting the password means it will be validated and written.
                IsExistingTrap = false;
                NotifyOfPropertyChange(() => Password);
            }
        }

        public IList<string> SecutiryTypes { get; private set; }

        public bool IsExistingTrap
        {
            // True only for SNMP3_1 traps; for SNMPv1 the stored flag has no effect.
            get { return _isExistingTrap && Model==GlobalConsts.SnmpTrapMode.SNMP3_1; }
            set
            {
                _isExistingTrap = value;
                NotifyOfPropertyChange(() => IsExistingTrap);
            }
        }

        public EditTrapDestinationViewModel(IDevice device, TrapHosts trap, List<TrapHosts> trapHosts, List<ISnmpUser2> snmpV3Users)
        {
            _device = device;
            _currentTrap = trap;
            _trapHosts = trapHosts;
            _snmpV3Users = snmpV3Users;

            // The first branch wins, so a ULC device that supports both SW capability and SNMPv3
            // still offers both types; only other ULC devices are limited to SNMPv1.
            if(device.Support.SwCapabilitySupported && device.Support.SnmpV3Supported)
            {
                SecutiryTypes = new List<string>{"SNMPv1", "SNMPv3"};
            }
            else if(device.IsUlcProduct)
            {
                SecutiryTypes = new List<string> { "SNMPv1"};
            }
            else
            {
                SecutiryTypes = new List<string> { "SNMPv1", "SNMPv3" };
            }

            DisplayName = "Trap Destination";

            Init(trap);
        }

        public System.Windows.Input.ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }

        public System.Windows.Input.ICommand OkCommand
        {
            get
            {
                // A new command is built on each read; its When condition keeps OK disabled while
                // the page has an error.
                return ActionCommand.When(() =>!IsErrorOnPage).Do(ApplyChanges);
            }
        }

        void Init(TrapHosts trap)
        {
            // A null IP becomes empty so that the Equals calls in IsDirty and ApplyChanges have a
            // non-null Ip to call on.
            Ip = trap.IP ?? string.Empty;
            Port = int.Parse(trap.Port);

            if(_device.Support.SnmpV3Supported)
            {
                // Model and User are copied only for SNMPv3 devices; otherwise they keep their
                // defaults.
                Model = trap.Model;
                User = trap.User;
            }
            // The stored password is never shown; the field starts empty.
            Password = string.Empty;   
            
            // Must run after the User and Password setters, which both clear the flag; a trap that
            // already has a user name starts as existing.
            IsExistingTrap = !trap.User.IsNullOrEmpty();
            // Turned on last, after all fields hold their loaded values.
            ValidationEnabled = true;
        }

        void Cancel()
        {
            TryClose();
        }
        void ApplyChanges()
        {
            // Turning validation on shows any field errors before the check below.
            ValidationEnabled = true;

            if(IsErrorOnPage)
                return;

            // A cancelled confirmation leaves the dialog open and writes nothing.
            if (IsManagementUserUsed())
            {
                if (MessageBoxViewModel.Show(
                                             string.Format(GlobalResource.snmpv3PasswordsConflict5k, User),
                                             DisplayName,
                                             System.Windows.MessageBoxButton.OKCancel, System.Windows.MessageBoxImage.Asterisk) == System.Windows.MessageBoxResult.Cancel)
                {
                    return;
                }
            }

            // With nothing changed, the dialog closes without contacting the device.
            if (!IsDirty)
            {
                TryClose();
                return;
            }

            //Trap host already exists
            if (_trapHosts != null && _trapHosts.Count > 0 &&
                _trapHosts.Any(trap => trap.IP.Equals(Ip) && !(trap.Index == _currentTrap.Index)))
            {

                if (!Ip.Equals("0.0.0.0"))
                {
                    MessageBoxViewModel.Show(GlobalResource.frmCnfgMilRTMsg_TrapDestExists, DisplayName, System.Windows.MessageBoxButton.OK);
                    return;
                }
            }

            IPAddress ip;
            // Ip has already passed IpValidation through IsErrorOnPage, so the parse succeeds
            // here.
            IPAddress.TryParse(Ip, out ip);


            //Setup the device
            if (!Ip.Equals(_currentTrap.IP))
            {
                _device.SetAttributeData(MibAttributes.TrapDestination, "0.0.0.0", _currentTrap.Index);

            }

            if (!Ip.Equals(_currentTrap.IP))
            {
                // The address family picks the attribute: IPv4 goes to TrapDestination and IPv6 to
                // TrapDestinationIPv6.
                switch (ip.AddressFamily)
                {
                    case System.Net.Sockets.AddressFamily.InterNetwork:
                        _device.SetAttributeData(MibAttributes.TrapDestination, Ip, _currentTrap.Index);
                        break;
                    case System.Net.Sockets.AddressFamily.InterNetworkV6:
                        if (_device.Support.IPv6Supported)
                        {
                            _device.SetAttributeData(MibAttributes.TrapDestinationIPv6, Ip, _currentTrap.Index);
                        }
                        break;
                }
            }

            if (Port != int.Parse(_currentTrap.Port))
            {
                _device.SetAttributeData(MibAttributes.TrapPort, Port, _currentTrap.Index);
            }

            if (_device.Support.SnmpV3Supported)
            {
                if (Model != _currentTrap.Model)
                {
                    // The security model is sent as its integer enum value.
                    _device.SetAttributeData(MibAttributes.TrapSecurityModel, (int) Model, _currentTrap.Index);
                    
                }
                if (Model == GlobalConsts.SnmpTrapMode.SNMP3_1)
                {
                    // When the user changes, the password is written with it, so the second
                    // password write below is skipped.
                    bool userUpdated = false;
                    if (!User.Equals(_currentTrap.User))
                    {
                        _device.SetAttributeData(MibAttributes.TrapUserName, User, _currentTrap.Index);
                        _device.SetAttributeData(MibAttributes.TrapPassword, Password, _currentTrap.Index);
                        userUpdated = true;
                    }

                    // A password alone is written only if it differs and the trap is not in the
                    // existing state, where the blank field stands for the kept password.
                    if (!Password.Equals(_currentTrap.Password) && !userUpdated && !IsExistingTrap)
                    {
                        _device.SetAttributeData(MibAttributes.TrapPassword, Password, _currentTrap.Index);
                    }
                }
            }

            // The attribute writes above are sent to the device by this request; the cached list
            // is touched only on success.
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP_TRAP_DESTINATION_IPADDRESS, e =>
                        {
                            if (e == null || e.Error != null)
                            {
                                MessageBoxViewModel.Show(
                                    string.Format("Set Trap Destination failed."),
                                    DisplayName,
                                    System.Windows.MessageBoxButton.OK);
                            }
                            else
                            {

                                //Set local data for cache.
                                _trapHosts[_currentTrap.Index - 1].IP = Ip;
                                // Trap indices are 1-based, so Index 1 maps to element 0; the list
                                // must be ordered by index.
                                _trapHosts[_currentTrap.Index - 1].Port = Port.ToString();

                                if (_device.Support.SnmpV3Supported)
                                {
                                    _trapHosts[_currentTrap.Index - 1].Model = Model;
                                    _trapHosts[_currentTrap.Index - 1].User = User;
                                    // The cache gets the password field's value, which is empty
                                    // when an existing trap was saved without a new password.
                                    _trapHosts[_currentTrap.Index - 1].Password = Password;
                                }

                                // On failure the dialog stays open so the user can retry.
                                TryClose();
                            }
                        });
        }
       
        bool IpValidation(string ip, out string errMessage)
        {
            errMessage = string.Empty;

            IPAddress testIp;
            if(!IPAddress.TryParse(ip, out testIp) || ip.StartsWith("0"))
            {
                errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                return false;
            }

            switch (testIp.AddressFamily)
            {
                case System.Net.Sockets.AddressFamily.InterNetwork:
                    if (string.IsNullOrEmpty(ip) || ip.Split('.').Length < 4 ||
                        !IPAddress.TryParse(ip, out testIp) || ip.Equals("255.255.255.255"))
                    {
                        errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                        return false;
                    }
                    break;
                // IPv6 addresses pass once they parse.
                case System.Net.Sockets.AddressFamily.InterNetworkV6:
                default:
                    break;
            }
        
            return true;
        }
        /// <summary>
        /// Requires a non-empty password without any of the characters ; space * @ ? | #, for
        /// example "ab cd" fails on the space.
        /// </summary>
        bool PasswordValidation(string password, out string errorMsg)
        {
            errorMsg = string.Empty;

            if (string.IsNullOrEmpty(password))
            {
                errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                return false;
            }

            if (password.IndexOf(";") != -1 ||
                password.IndexOf(" ") != -1 ||
                password.IndexOf("*") != -1 ||
                password.IndexOf("@") != -1 ||
                password.IndexOf("?") != -1 ||
                password.IndexOf("|") != -1 ||
                password.IndexOf("#") != -1)
            {
                errorMsg = GlobalResource.frmLoginMsg_InvalidChars;
                return false;
            }
            return true;
        }


        /// <summary>
        /// Resets the 1-based slot index after a Yes/No confirmation; trapHosts supplies the
        /// current values and receives the reset values on success.
        /// </summary>
        internal static void ClearHost(int index, List<TrapHosts> trapHosts, IDevice device)
        {
            if (
                MessageBoxViewModel.Show(GlobalResource.ClearTrapHostQuestion, "Trap Destination", System.Windows.MessageBoxButton.YesNo,
                    System.Windows.MessageBoxImage.Question) == System.Windows.MessageBoxResult.No)
                return;

            IPAddress currentIp;
            // An IP that does not parse is treated as IPv4 through IPAddress.Any, so the IPv4
            // reset is used.
            if (!IPAddress.TryParse(trapHosts[index - 1].IP, out currentIp))
                currentIp = IPAddress.Any;

            // The port is reset to the default trap port 162.
            device.SetAttributeData(MibAttributes.TrapPort, "162", index);
            switch (currentIp.AddressFamily)
            {
                case System.Net.Sockets.AddressFamily.InterNetwork:
                    
                    device.SetAttributeData(MibAttributes.TrapDestination, "0.0.0.0", index);
                    break;
                case System.Net.Sockets.AddressFamily.InterNetworkV6:
                    if (device.Support.IPv6Supported)
                    {
                        device.SetAttributeData(MibAttributes.TrapDestinationIPv6, "::", index);
                    }
                    break;
            }

            if (device.Support.SnmpV3Supported)
            {
                // The SNMPv3 fields are reset when the slot is in SNMP3_1 mode or has a user name;
                // the model is sent as "1".
                if (trapHosts[index - 1].Model == GlobalConsts.SnmpTrapMode.SNMP3_1
                    || !string.IsNullOrEmpty(trapHosts[index - 1].User))
                {
                    device.SetAttributeData(MibAttributes.TrapUserName, "", index);
                    device.SetAttributeData(MibAttributes.TrapSecurityModel, "1", index);
                }
            }

            device.SetDataRequest(BLConsts.eMPBLInterrupts.SNMP_TRAP_DESTINATION_IPADDRESS, e =>
            {
                if (e == null || e.Error != null)
                {
                    MessageBoxViewModel.Show(
                        string.Format("Clear Trap Destination failed."),
                        "MessageBox",
                        System.Windows.MessageBoxButton.OK);
                }
                else
                {
                    //Set local data for cache.
                    trapHosts[index - 1].IP = "0.0.0.0";
                    trapHosts[index - 1].Port = "162";

                    if (device.Support.SnmpV3Supported)
                    {
                        trapHosts[index-1].Model = GlobalConsts.SnmpTrapMode.SNMPv1;
                        trapHosts[index-1].User = "";
                        trapHosts[index-1].Password = "";
                    }
                }
            });
        }

        #region IDataErrorInfo Implementation
        public string Error
        {
            get { return string.Empty; }
        }

        public string this[string columnName]
        {
            get
            {
                // While validation is off, every field reports no error.
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }

                string errorMsg = string.Empty;

                switch (columnName)
                {
                    case "Ip":
                        // The message from IpValidation is returned as is; it stays empty for a
                        // valid address.
                        IpValidation(Ip, out errorMsg);
                        break;

                    case "User":
                        // A user name is required only in SNMP3_1 mode.
                        if (Model == GlobalConsts.SnmpTrapMode.SNMP3_1 && string.IsNullOrEmpty(User))
                        {
                            errorMsg = "This field cannot be empty";
                        }
                        break;

                    case "Password":
                        // The password is checked only in SNMP3_1 mode and when it is not the kept
                        // password of an existing trap.
                        if (Model == GlobalConsts.SnmpTrapMode.SNMP3_1 && !IsExistingTrap)
                        {
                            PasswordValidation(Password, out errorMsg);
                        }
                        break;
                }
                // Property names other than the three above always return an empty string.
                return errorMsg;
            }
        }

        #endregion

        #region IHaveHelpId Members

        public string HelpID
        {
            // The help ID is the full name of this runtime type.
            get { return GetType().ToString(); }
        }

        #endregion
    }
}
