/*
 * Abstract base for WiFi configuration pages that edits channel, TX power, IP address and password
 * against a baseline held in m_initialValues. Subclasses must assign m_initialValues before
 * InitPageFields runs and must fill TxPowerList. They may override IsPowerModeChanged to add a
 * power-mode setting. FindDirtyAttributes serves two purposes: it detects changes for IsPageDirty,
 * and when asked it stages the changed MIB attributes for SetDirtyAttributes, which then sends one
 * WifiConfigSet request. The string indexer supplies per-field validation messages once
 * ValidationEnabled is switched on.
 */
using System;
using System.Collections.Generic;
using System.Net;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.ComponentModel;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.ViewModels;
using INotifyPropertyChanged = System.ComponentModel.INotifyPropertyChanged;
using LogoFX.Infra;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    internal abstract class WifiConfigBase : PageViewModel
    {
        /// <summary>
        /// Placeholder meaning "password unchanged"; a password equal to it is never counted as
        /// dirty or sent.
        /// </summary>
        protected const string INIT_PASSWORD = "********";
        protected IWiFiConfig m_initialValues;

        public WifiConfigBase(IDevice device) : base(device)
        {
            Name = GlobalResource.WifiPageTitle;

            // Offers channels 1 to 11.
            ChannelsList = new List<int>()
            {
                1,
                2,
                3,
                4,
                5,
                6,
                7,
                8,
                9,
                10,
                11
            };
        }
        public abstract bool ChangeModeEnabled { get; protected set; }

        public ICommand ChangePasswordCommand
        {
            // Each read creates a new command that opens the change-password dialog modally.
            get { return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new ChangePasswordBaseViewModel())); }
        }

        public string Password { get; set; }
        public string ConfirmPassword { get; set; }

        protected string _ipAddress;
        private string _ipAddressLastPart;

        public string IpAddress
        {
            get
            {
                return _ipAddress;
            }
            set
            {
                _ipAddress = value;
                // Also publishes the address through SharedDataHelper; no change notification is
                // raised here.
                SharedDataHelper.WifiIpAddress = _ipAddress;
            }
        }

        public string IpAddressLastPart
        {
            get
            {
                var split = _ipAddress.Split('.');
                if (split.Length == 4)
                {
                    _ipAddressLastPart = split[2] + "." + split[3];
                }
                return _ipAddressLastPart;
            }
            set
            {
                _ipAddressLastPart = value;
                IpAddress = "192.168." + value;
                NotifyOfPropertyChange(()=>IpAddressLastPart);
            }
        }

        private int _txPower;

        public int TxPower
        {
            get { return _txPower; }
            set
            {
                _txPower = value;
                NotifyOfPropertyChange(() => TxPower);
            }
        }

        public List<int> TxPowerList { get; protected set; }

        private int _channel;

        public int Channel
        {
            get { return _channel; }
            set
            {
                _channel = value;
                NotifyOfPropertyChange(() => Channel);
            }
        }

        public List<int> ChannelsList { get; protected set; }

        public bool IsUlc { get; protected set; }

        internal override bool IsPageDirty
        {
            get { return FindDirtyAttributes(); }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                string errMessage;
                if (!IsIpValid(_ipAddress, out errMessage))
                {
                    return true;
                }
                // The placeholder contains '*', which IsPasswordValid rejects, so without the
                // placeholder check an untouched page would always report an error.
                if (!IsPasswordValid(Password, out errMessage) && !Password.Equals(INIT_PASSWORD))
                {
                    return true;
                }
                // Confirmation must match exactly; both fields are reset to the placeholder
                // together, so an untouched page passes.
                if (!ConfirmPassword.Equals(Password))
                {
                    return true;
                }
                return false;
            }
        }

        internal override bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }
            set
            {
                m_beginValidation = value;
                // Re-raising these notifications makes bound fields query the indexer again, so
                // errors appear as soon as validation starts.
                NotifyOfPropertyChange(() => IpAddressLastPart);
                NotifyOfPropertyChange(() => Password);
                NotifyOfPropertyChange(() => ConfirmPassword);
            }
        }

        protected override void  InitPageFields()
        {
            Password = INIT_PASSWORD;
            ConfirmPassword = INIT_PASSWORD;
            Channel = m_initialValues.Channel;
            TxPower = m_initialValues.TxPower;
            IpAddress = m_initialValues.IpAddress;
            // The IpAddress setter does not notify, so the derived last-part field is refreshed
            // explicitly.
            NotifyOfPropertyChange(()=>IpAddressLastPart);
        }

        /// <summary>
        /// With isSetRequired false this only compares against the baseline. With true it also
        /// stages each changed value through SetAttributeData.
        /// </summary>
        private bool FindDirtyAttributes(bool isSetRequired = false)
        {
            m_isPageDirty = false;
            // Called after m_isPageDirty is reset, so a subclass override can mark the page dirty
            // without the flag being cleared afterwards.
            var isPowerModeDirty = IsPowerModeChanged(isSetRequired);
            if (Channel != m_initialValues.Channel )
            {
                if (isSetRequired)
                {
                    m_device.SetAttributeData(MibAttributes.WifiChannel, Channel);
                }
                m_isPageDirty = true;
            }

            if (TxPower != m_initialValues.TxPower )
            {
                if (isSetRequired)
                {
                    m_device.SetAttributeData(MibAttributes.WifiTxPower, TxPower);
                }
                m_isPageDirty = true;
            }

            // A null address is never treated as a change.
            if (_ipAddress != null && !_ipAddress.Equals(m_initialValues.IpAddress))
            {
                if (isSetRequired)
                {
                    m_device.SetAttributeData(MibAttributes.WifiNetwork, _ipAddress);
                }
                m_isPageDirty = true;
            }

            if (!Password.Equals(INIT_PASSWORD))
            {
                if (isSetRequired)
                {
                    m_device.SetAttributeData(MibAttributes.WifiPassword, Password);
                }
                m_isPageDirty = true;
            }

            // The restart attribute is staged only when saving something changed, the access point
            // is not Off, and the power mode did not change.
            if (isSetRequired && m_isPageDirty && m_device.WiFiConfig.ApStatus != BLConsts.WiFiApStatuses.Off && !isPowerModeDirty)
            {
                m_device.SetAttributeData(MibAttributes.WifiRestart, 1);
            }
            return m_isPageDirty;
        }

        protected bool IsIpValid(string ipAddr, out string errMessage)
        {
            errMessage = string.Empty;
            if (string.IsNullOrEmpty(ipAddr))
            {
                errMessage = "This field cannot be empty";
                return false;
            }

            IPAddress ip;
            // TryParse also accepts short or IPv6 forms, so the four-part check below is still
            // needed.
            if ((!IPAddress.TryParse(ipAddr, out ip)))
            {
                errMessage = "Incorrect format";
                return false;
            }

            var split = ipAddr.Split('.');
            if (split.Length != 4)
            {
                errMessage = "Incorrect format";
                return false;
            }

            // A last octet of "0" or "255" is rejected by plain string comparison.
            if (split[3].Equals("0") || (split[3].Equals("255")))
            {
                errMessage = "Incorrect input (not valid last octet)";
                return false;
            }
            
            // The subnet check runs last, and its message becomes the returned error.
            if (!ValidatationIpSubnet(out errMessage))
                return false;

            return true;
        }

        private bool ValidatationIpSubnet(out string errMessage)
        {
            errMessage = string.Empty;
            // Products that are not ULC skip the subnet check.
            if (!m_device.IsUlcProduct)
            {
                return true;
            }

            // The address fails when it shares a subnet with SharedDataHelper.IpAddress under
            // SharedDataHelper.SubnetMask.
            if (CValidateIPs.IsTheSameSubnet(IpAddress, SharedDataHelper.IpAddress, SharedDataHelper.SubnetMask, out errMessage))
            {
                return false;
            }
            return true;
        }

        protected bool IsPasswordValid(string password, out string errorMsg, int minPassLenth = 8)
        {
            errorMsg = string.Empty;

            try
            {
                if (string.IsNullOrEmpty(password))
                {
                    errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                    return false;
                }
                // The minimum length defaults to 8 characters and is inserted into the error
                // message.
                if (password.Length < minPassLenth)
                {
                    errorMsg = string.Format(GlobalResource.EightCharPasswordMinSize, minPassLenth);
                    return false;
                }
                // Rejects any of these characters: semicolon, space, '*', '@', '?', '|' and '#'.
                if (password.IndexOf(";", StringComparison.Ordinal) != -1 || password.IndexOf(" ", StringComparison.Ordinal) != -1
                                || password.IndexOf("*", StringComparison.Ordinal) != -1 || password.IndexOf("@", StringComparison.Ordinal) != -1
                                || password.IndexOf("?", StringComparison.Ordinal) != -1 || password.IndexOf("|", StringComparison.Ordinal) != -1
                                || password.IndexOf("#", StringComparison.Ordinal) != -1)
                {
                    errorMsg = (GlobalResource.frmLoginMsg_InvalidChars);
                    return false;
                }

                errorMsg = string.Empty;
                return true;
            }
            catch (Exception ex)
            {
                // Any exception is logged and the password is treated as invalid.
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// The base page has no power mode, so it never reports a change.
        /// </summary>
        protected virtual bool IsPowerModeChanged(bool isSetRequired)
        {
            return false;
        }

        internal override void UpdateInitialValues()
        {
            m_initialValues.Channel = Channel;
            m_initialValues.TxPower = TxPower;
            m_initialValues.IpAddress = _ipAddress;
            // Passwords are reset to the placeholder after a save so the same password is not sent
            // again.
            Password = INIT_PASSWORD;
            ConfirmPassword = INIT_PASSWORD;

        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // Stages the changed attributes; when nothing changed, no request is sent and the
            // callback is not invoked.
            if (FindDirtyAttributes(true))
            {
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.WifiConfigSet, arg =>
                    {
                        // The baseline updates only on success, so a failed save stays dirty.
                        if (arg != null && arg.Error == null)
                        {
                            UpdateInitialValues();
                        }
                        callback(arg);
                    });
            }
        }

        public override string this[string columnName]
        {
            get
            {
                // No messages are shown until ValidationEnabled is set.
                if (!ValidationEnabled)
                    return string.Empty;

                m_isErrorOnPage = false;
                string msg = string.Empty;

                switch (columnName)
                {
                    case "IpAddressLastPart":
                        {
                            // The return value is ignored; msg stays empty when the address is
                            // valid.
                            IsIpValid(_ipAddress, out msg);
                            break;
                        }
                    case "Password":
                        {
                            // A message is kept only for an invalid password that is not the
                            // placeholder; otherwise it is cleared.
                            if (!IsPasswordValid(Password, out msg) && !Password.Equals(INIT_PASSWORD))
                                break;
                            msg = string.Empty;
                            break;
                        }
                    case "ConfirmPassword":
                        {
                            if (!ConfirmPassword.Equals(Password))
                            {
                                msg = GlobalConsts.WmuxPasswordNotMatch;
                            }
                            break;
                        }
                }
                return msg;
            }
        }
    }
}
