/*
 * Lets the user edit the device IP address that the process controller uses. The constructor takes
 * the screen manager, runtime settings, controller and shared data from the IoC container. It
 * seeds the input from the saved setting, or from the controller's default when none is saved. OK
 * parses the entry, stores it in the runtime settings, passes it to the controller and closes the
 * connection window. An entry that cannot be parsed raises IsIpAddressInvalid instead, and
 * RemoveErrorAction clears it again.
 */
using System;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using VelmeVan.Common;

namespace VelmeVan.Pages.ViewModels
{
    public class ConfigureConnectionToDeviceViewModel : ObjectViewModel
    {
        #region memebers
        /// <summary>
        /// Raw text bound to the input box; it is parsed only when OK runs.
        /// </summary>
        private string _ipAddress;
        private bool _isIpAddressInvalid;
        private readonly IFtaScreenManager _screenManager;
        private readonly IRuntimeSettings _settings;
        private readonly IFtaProcessController _controller;
        private readonly IFtaSharedDataService _sharedData;
        #endregion

        #region properties

        public string IpAddress
        {
            get { return _ipAddress; }
            set
            {
                _ipAddress = value;
                NotifyOfPropertyChange(() => IpAddress);
            }
        }
        
        /// <summary>
        /// Error flag for the view: a failed OK sets it and RemoveErrorAction resets it; editing
        /// IpAddress does not touch it.
        /// </summary>
        public bool IsIpAddressInvalid
        {
            get { return _isIpAddressInvalid; }
            set
            {
                _isIpAddressInvalid = value;

                NotifyOfPropertyChange(() => IsIpAddressInvalid);
            }
        }

        #endregion

        #region Commands

        public ICommand CloseWindowCommand
        {
            get
            {
                return ActionCommand.Do(CloseWindow);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(ApplyChangesAndClose);
            }
        }

        #endregion
        #region ctor


        public ConfigureConnectionToDeviceViewModel()
        {
            _screenManager = IoC.Get<IFtaSharedDataService>().ScreenManager;
            _settings = IoC.Get<IRuntimeSettings>();
            _controller = IoC.Get<IDataAccess>().FtaController;
            _sharedData = IoC.Get<IFtaSharedDataService>();

            // A null saved setting means no address was stored yet, so the controller's default is
            // shown instead.
            IpAddress = _settings.IpAddress ?? _controller.DefaultIpAddress;
            IsIpAddressInvalid = false;
        }
        #endregion

        #region functions

        private void CloseWindow()
        {
            _screenManager.CloseConnectionToDeviceWindow(); 
        }
        private void ApplyChangesAndClose()
        {
            // If the entry equals the stored address and the device is already connected, nothing
            // would change, so the window just closes without calling ChangeIp. A different
            // address, or the same one while disconnected, goes through the full apply path.
            if (_settings.IpAddress != null && _settings.IpAddress.Equals(IpAddress) && _sharedData.DeviceConnectionState == ConnectionStates.Connected)
            {
                CloseWindow();
                return;
            }
            // A null result marks the text as not an address: the flag is raised and the window
            // stays open.
            var enteredIp = GlobalMethods.GetIpValue(IpAddress);
            if (enteredIp == null)
            {
                IsIpAddressInvalid = true;
                return;
            }

            // The parsed value is turned back into text and parsed again, so the saved setting is
            // the address's string form rather than the raw entry.
            if (System.Net.IPAddress.TryParse(enteredIp.ToString(), out enteredIp))
            {
                _settings.IpAddress = enteredIp.ToString();
                // The setting is written first, and the controller is then given that same stored
                // string.
                _controller.ChangeIp(_settings.IpAddress);
                CloseWindow();
            }
            else
            {
                IsIpAddressInvalid = true;
            }
        }
        #endregion

        public void RemoveErrorAction()
        {
            IsIpAddressInvalid = false;
        }
    }
}
