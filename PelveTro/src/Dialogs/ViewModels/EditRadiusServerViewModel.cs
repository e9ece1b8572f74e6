/*
 * Backs a dialog that edits one RADIUS server entry of a device. The constructor copies the
 * server's values into editable properties, and validation runs through both the IDataErrorInfo
 * indexer and IsErrorOnPage. On OK, ApplyChanges compares the edits with the original server and
 * writes each changed field to the device as an attribute at the server's index. It then sends a
 * DataReset request whose callback updates the shared server list and can trigger a resync. For
 * BtsCommon devices it also keeps the device's RadiusServerItems collection in step and asks the
 * user before servers of other types share an IP and port. The static ClearServer deletes an entry
 * by writing an empty IP.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Net;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALImpl;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Infra;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    class EditRadiusServerViewModel : Screen, IDataErrorInfo, IHaveHelpId
    {
        #region member fields

        /// <summary>
        /// Placeholder secret. Init shows it when the server has no secret. While Password still
        /// equals it, the secret counts as untouched and ApplyChanges does not write it.
        /// </summary>
        private const string GENERAL_PASSWORD = @"123456";
        /// <summary>
        /// Marks a server slot with no address. IsEmptyIp treats it, null and empty alike;
        /// ClearServer writes it to delete a server.
        /// </summary>
        private const string EMPTY_IP = @"0.0.0.0";
        /// <summary>
        /// Gates the IDataErrorInfo indexer: while false, every column reports no error.
        /// </summary>
        private bool m_validationEnabled;

        private readonly IDevice _device;
        private readonly BtsCommon _btsDevice;
        /// <summary>
        /// Original server values, used for dirty checks, attribute names and the 1-based Index
        /// into _servers.
        /// </summary>
        private readonly IRadiusServer _currentServer;
        /// <summary>
        /// Shared list that the dialog updates in place after a successful write, at position Index
        /// - 1.
        /// </summary>
        private readonly List<IRadiusServer> _servers;
        private string _ip;
        private string _password;
        private string _confPassword;
        private int _port;
        private int _retries;
        private int _timeout;
        private int _accountingPort;
        /// <summary>
        /// True when the server had a non-empty IP when the dialog opened. Any assignment to
        /// Password clears it, so secret validation and secret writes then apply.
        /// </summary>
        private bool _isExistingServer;
        /// <summary>
        /// When true, changes to IP, port, secret or accounting port warn the user and, once
        /// written, trigger an air resync.
        /// </summary>
        private bool _isResyncOnChangeRequired;
        private readonly RadiusServerType _radiusType;
        private bool _isConfPasswordNeeded;
        #endregion

        #region public properties

        /// <summary>
        /// get - IDevice device
        /// </summary>
        public IDevice Device { get { return _device; } }

        /// <summary>
        /// Mirrors the indexer checks without depending on ValidationEnabled; OkCommand and
        /// ApplyChanges both rely on it. For a new server, both secret fields must be non-empty and
        /// free of the banned characters. They must also match unless the secret is the
        /// placeholder. For example, Password "abc" with ConfPassword "" returns true, which keeps
        /// OK disabled.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                string errMsg;

                // Check IP  
                if (!IpValidation(Ip, out errMsg))
                {
                    return true;
                }

                // Check Secret
                if (!_isExistingServer && !SecretValidation(Password, out errMsg))
                {
                    return true;
                }

                // Check ConfSecret
                if (!_isExistingServer && !SecretValidation(ConfPassword, out errMsg, "conf"))
                {
                    return true;
                }

                // Check password 
                // for new server cases
                if (!_isExistingServer && !Password.Equals(GENERAL_PASSWORD) && !ConfSecretValidation(Password, ConfPassword, out errMsg))
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Set to true by the Password setter once a non-placeholder secret is typed. Only the
        /// constructor sets it back to false.
        /// </summary>
        public bool IsConfPasswordNeeded
        {
            get
            {
                return _isConfPasswordNeeded;
            }
            set
            {
                _isConfPasswordNeeded = value;
                NotifyOfPropertyChange(() => IsConfPasswordNeeded);
            }
        }

        /// <summary>
        /// Turning validation on raises change notices for Ip and Password so that bound views
        /// query the indexer again and show any errors at once.
        /// </summary>
        public bool ValidationEnabled
        {
            get
            {
                return m_validationEnabled;
            }
            set
            {
                m_validationEnabled = value;
                if (m_validationEnabled)
                {
                    NotifyOfPropertyChange(() => Ip);
                    NotifyOfPropertyChange(() => Password);
                }
            }
        }


        /// <summary>
        /// Compares each edited field with _currentServer. The secret counts as changed only for a
        /// new server whose password differs from the placeholder, so an untouched existing secret
        /// never makes the dialog dirty.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                if (!Ip.Equals(_currentServer.Ip))
                {
                    return true;
                }

                if (Port != _currentServer.Port)
                {
                    return true;
                }

                if (Timeout != _currentServer.Timeout)
                {
                    return true;
                }

                if (Retries != _currentServer.Retries)
                {
                    return true;
                }

                // NOTE: Secret always is being ask
                //       If New server created, password will be forced from admin (different from "123456"
                //       If Exist server is being changed, we'll enforce default pin to be 123456, only if it
                //       wasnt "touched" other then this case it will be dirty

                if (!IsExistingServer && !Password.Equals(GENERAL_PASSWORD))
                {
                    return true;
                }

                if (AccountingPort != _currentServer.AccountingPort)
                {
                    return true;
                }

                return false;
            }
        }

        public string Ip
        {
            get { return _ip; }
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
        public int AccountingPort
        {
            get { return _accountingPort; }
            set
            {
                _accountingPort = value;
                NotifyOfPropertyChange(() => AccountingPort);
            }
        }
        /// <summary>
        /// Any assignment, even one of the same value, marks the server as not existing. This is
        /// why Init must set IsExistingServer after Password.
        /// </summary>
        public string Password
        {
            get { return _password; }
            set
            {
                _password = value;
                IsExistingServer = false;
                if (!string.IsNullOrEmpty(_password) && !_password.Equals(GENERAL_PASSWORD))
                {
                    IsConfPasswordNeeded = true;
                }
                NotifyOfPropertyChange(() => Password);
            }
        }
        public string ConfPassword
        {
            get
            {
                return _confPassword;
            }
            set
            {
                _confPassword = value;
                NotifyOfPropertyChange(() => ConfPassword);
            }
        }
        public int Retries
        {
            get { return _retries; }
            set
            {
                _retries = value;
                NotifyOfPropertyChange(() => Retries);
            }
        }
        public int Timeout
        {
            get { return _timeout; }
            set
            {
                _timeout = value;
                NotifyOfPropertyChange(() => Timeout);
            }
        }
        public bool IsExistingServer
        {
            get { return _isExistingServer; }
            set
            {
                _isExistingServer = value;
                NotifyOfPropertyChange(() => IsExistingServer);
            }
        }

        /// <summary>
        /// Set by ApplyChanges when IP, port, accounting port or secret is written; retries and
        /// timeout alone leave it false. The DataReset callback reads it to decide on a resync.
        /// </summary>
        public bool IsTestRequired { get; private set; }

        private bool IsEmptyIp(string ip)
        {
            return (String.IsNullOrEmpty(ip) || ip.Equals(EMPTY_IP));
        }

        public bool IsPortConfigEnabled { get; set; }

        /// <summary>
        /// Requires an IBts device whose support object, cast to ISupportBts, reports accounting
        /// support but not enhanced authorization.
        /// </summary>
        public bool IsAccountingSupported
        {
            get
            {
                // The && chain stops before the casts when Device is not IBts.
                return Device is IBts &&
                       ((ISupportBts)Device.Support).RadiusAccountingSupported &&
                       !((ISupportBts)Device.Support).EnhancedRadiusAuthorizationSupported;
            }
        }

        public string PortType { get; set; }
        #endregion

        #region Constructor

        /// <summary>
        /// Init runs before IsConfPasswordNeeded is reset, because Init's Password assignment can
        /// set it to true. _btsDevice is null for devices that are not BtsCommon, and every
        /// collection helper returns early in that case.
        /// </summary>
        public EditRadiusServerViewModel(IDevice device, IRadiusServer server, List<IRadiusServer> servers,
            RadiusServerType radiusType, bool isResyncOnChangeRequired = false)
        {
            _device = device;
            _currentServer = server;
            _servers = servers;
            _isResyncOnChangeRequired = isResyncOnChangeRequired;
            _radiusType = radiusType;
            Init(server);
            IsConfPasswordNeeded = false;
            PortType = GetPortTypeCaption();
            _btsDevice = device as BtsCommon;
        }
        #endregion

        #region public commands

        void Cancel()
        {
            TryClose();
        }

        public ICommand CancelCommand { get { return ActionCommand.Do(Cancel); } }

        /// <summary>
        /// A new command is built on each get, and it can run only while IsErrorOnPage is false.
        /// </summary>
        public ICommand OkCommand { get { return ActionCommand.When(() => !IsErrorOnPage).Do(ApplyChanges); } }

        #endregion

        #region private methods

        // Initial controls setting
        private void Init(IRadiusServer server)
        {
            DisplayName = @"RADIUS Server";
            // Coalescing to empty keeps the later Ip.Equals calls from failing on null.
            Ip = server.Ip ?? string.Empty;
            Port = server.Port;
            Retries = server.Retries;
            Timeout = server.Timeout;
            // An empty stored secret is shown as the placeholder, so an untouched field is never
            // treated as a new secret.
            Password = string.IsNullOrEmpty(server.Secret) ? GENERAL_PASSWORD : server.Secret;
            ConfPassword = string.Empty;
            AccountingPort = server.AccountingPort;
            IsExistingServer = !IsEmptyIp(server.Ip);
            // Raises notices so the indexer checks the initial values immediately.
            ValidationEnabled = true;
            IsTestRequired = false;
            IsPortConfigEnabled = server.IsPortConfigEnabled;
        }

        private string GetPortTypeCaption()
        {
            switch (_radiusType)
            {
                case RadiusServerType.Dotx:
                    return "Authentication Port:";
                default:
                    return "Port:";
            }
        }

        /// <summary>
        /// Backend support for DOTx server parameters
        /// </summary>
        public bool IsAuthenticationDotxServer
        {
            get
            {
                return _radiusType == RadiusServerType.Dotx;
            }
        }

        /// <summary>
        /// Backend support for DOTx server parameters
        /// </summary>
        public bool IsAccountingDotxServer
        {
            get
            {
                return _radiusType == RadiusServerType.DotxAccounting;
            }
        }

        public bool ShowForDotxServer
        {
            get
            {
                return IsAuthenticationDotxServer || IsAccountingDotxServer;
            }
        }

        /// <summary>
        /// Order of steps: validate, skip if unchanged, reconcile the collection for BtsCommon
        /// devices, confirm the accounting restart and the resync, check for duplicate IPs, write
        /// the changed attributes, then send DataReset and finish in its callback.
        /// </summary>
        void ApplyChanges()
        {
            ValidationEnabled = true;
            if (IsErrorOnPage)
            {
                return;
            }

            // With nothing changed, the dialog closes without touching the device.
            if (!IsDirty)
            {
                TryClose();
                return;
            }

            // Returns false, so nothing is applied, when the user declines sharing an IP and port
            // with another server type; a device that is not a BtsCommon has no such list.
            if (!HandleServersOfOtherTypes())
            {
                // The dialog stays open with no attributes written.
                return;
            }

            // For a sector device whose accounting mode is active for this server type, the user
            // must accept an accounting restart. Cancel closes the dialog without saving.
            if (_device is IBtsSector)
            {
                if ((_radiusType == RadiusServerType.Authentication
                    && ((IBtsSector) _device).Radius.IsRadiusHsuAccountingMode)
                    || (_radiusType == RadiusServerType.Dotx
                    && ((ISecurityBts) _device.Security).AccountingMode8021x))
                {
                    System.Windows.MessageBoxResult res = MessageBoxViewModel.Show(GlobalResource.RestartAccountingMechanism,
                        GlobalResource.RadiusServerConfigTitle,
                        System.Windows.MessageBoxButton.OKCancel);

                    if (res != System.Windows.MessageBoxResult.OK)
                    {
                        Cancel();
                        return;
                    }
                }
            }

            // In case this is the "Authentication"  Server, and the IP has been changed 
            //      data sync is required
            // NOTE: For BTS we can verify that AUTH/Accounting are the same
            //       For SS not.. 

            if (_isResyncOnChangeRequired &&
                (!Ip.Equals(_currentServer.Ip) ||
                 Port != _currentServer.Port ||
                 (!Password.Equals(GENERAL_PASSWORD) && !IsExistingServer) ||
                 AccountingPort != _currentServer.AccountingPort))
            {
                // Shown only when resync is required and the IP, port, a new secret or the
                // accounting port changed; retries or timeout alone skip it. Answering No leaves
                // the dialog open, although RadiusServerItems has already been updated by
                // HandleServersOfOtherTypes.
                System.Windows.MessageBoxResult res = MessageBoxViewModel.Show(
                    string.Concat(GlobalResource.multiMsg177, Environment.NewLine, GlobalResource.genMsg_IF_CONTINUE),
                    GlobalResource.frmOptionsMsg_Warning, System.Windows.MessageBoxButton.YesNo);

                if(res == System.Windows.MessageBoxResult.No)
                    return;
            }

            // Reset before the writes below set it again for each change that needs a test.
            IsTestRequired = false;

            // Verify that ip isn't duplicate in Radius servers list
            // Verification in loop to exect ip duplicates count +1 (each element should have uniqu ip)
            if (_servers != null && _servers.Count > 0 && 
                _servers.Any(server => !string.IsNullOrEmpty(server.Ip) && 
                    server.Ip.Equals(Ip) && !(server.Index == _currentServer.Index)) && !IsEmptyIp(Ip))
            {
                // Reached when another list entry with a different Index holds the same non-empty
                // IP and the new IP is not empty. For example, editing server 2 to an IP that
                // server 1 already holds stops here with nothing written.
                MessageBoxViewModel.Show(
                    string.Format(GlobalResource.SameRadiusServerType, _currentServer.ServerTypeToDisplay),
                    DisplayName);
                return;
            }

                IPAddress ip;
                IPAddress.TryParse(Ip, out ip);

                // Each changed field is written to its attribute at the server's index. When the
                // device lacks SNMP RADIUS authentication support and a duplicate attribute name
                // exists, the same value is also written there.
                if (!Ip.Equals(_currentServer.Ip))
                {
                    _device.SetAttributeData(_currentServer.IpAddrerssMib, Ip, _currentServer.Index);

                    if (_device.Support.RadiusSnmpAuthenticationSupported == false && _currentServer.IpAddrerssMibDuplicate != null)
                    {
                        _device.SetAttributeData(_currentServer.IpAddrerssMibDuplicate, Ip, _currentServer.Index);
                    }

                    IsTestRequired = true;
                }

                if (Port != _currentServer.Port)
                {
                    _device.SetAttributeData(_currentServer.PortMib, Port, _currentServer.Index);

                    if (_device.Support.RadiusSnmpAuthenticationSupported == false && _currentServer.PortMibDuplicate != null)
                    {
                        _device.SetAttributeData(_currentServer.PortMibDuplicate, Port, _currentServer.Index);
                    }

                    IsTestRequired = true;
                }

                // Retries and timeout writes do not set IsTestRequired, so they never cause a
                // resync.
                if (Retries != _currentServer.Retries)
                {
                    _device.SetAttributeData(_currentServer.NumberOfRetriesMib, Retries, _currentServer.Index);

                    if (_device.Support.RadiusSnmpAuthenticationSupported == false && _currentServer.NumberOfRetriesMibDuplicate != null)
                    {
                        _device.SetAttributeData(_currentServer.NumberOfRetriesMibDuplicate, Retries, _currentServer.Index);
                    }

                }

                if (Timeout != _currentServer.Timeout)
                {
                    _device.SetAttributeData(_currentServer.ServerTimeoutMib, Timeout, _currentServer.Index);

                    if (_device.Support.RadiusSnmpAuthenticationSupported == false && _currentServer.ServerTimeoutMibDuplicate != null)
                    {
                        _device.SetAttributeData(_currentServer.ServerTimeoutMibDuplicate, Timeout, _currentServer.Index);
                    }
                }

                if (AccountingPort != _currentServer.AccountingPort)
                {
                    _device.SetAttributeData(_currentServer.AccountingPortMib, AccountingPort, _currentServer.Index);
                    IsTestRequired = true;
                }

                // The secret is written only when it is new, is not the placeholder and matches
                // the confirmation.
                if (!Password.Equals(GENERAL_PASSWORD) && !IsExistingServer && ConfPassword.Equals(Password))
                {
                    _device.SetAttributeData(_currentServer.SecretMib, Password, _currentServer.Index);

                    if (_device.Support.RadiusSnmpAuthenticationSupported == false && _currentServer.SecretMibDuplicate != null)
                    {
                        _device.SetAttributeData(_currentServer.SecretMibDuplicate, Password, _currentServer.Index);
                    }

                    IsTestRequired = true;
                }

                // The callback runs when the request completes. On error the dialog stays open and
                // the list is left unchanged. On success, the list entry at Index - 1 takes the
                // edited values, and an empty password is stored as the placeholder.
                _device.SetDataRequest(BLConsts.eMPBLInterrupts.DataReset, e =>
                {
                    if (e == null || e.Error != null)
                    {
                        MessageBoxViewModel.Show(@"Set Server parameters failed.", DisplayName);
                        return;
                    }

                    _servers[_currentServer.Index - 1].Ip = Ip;
                    _servers[_currentServer.Index - 1].Port = Port;
                    _servers[_currentServer.Index - 1].Secret = string.IsNullOrEmpty(Password) ? GENERAL_PASSWORD : Password;
                    _servers[_currentServer.Index - 1].Timeout = Timeout;
                    _servers[_currentServer.Index - 1].Retries = Retries;
                    _servers[_currentServer.Index - 1].AccountingPort = AccountingPort;
                    _servers[_currentServer.Index - 1].NotifyOnChange();

                    // A resync is requested only when a value that needs a test was written and
                    // this server requires a resync.
                    if (IsTestRequired && _isResyncOnChangeRequired)
                    {
                        _device.SetAttributeData(MibAttributes.AirResync, "0");
                        _device.SetDataRequest(BLConsts.eMPBLInterrupts.Resync);
                    }

                    TryClose();
                });
        }

        /// <summary>
        /// Decides whether the edited IP and port may be shared with the collection items that
        /// already use them. Authentication and Accounting may share with their pair type, but only
        /// when no third type shares the key, at most two items match and at most one is of the
        /// pair type. For example, matches [Accounting] pass, while [Accounting, Accounting] fail.
        /// Other types pass only with no matches, which never holds here because the caller has
        /// already found one. After the user answers Yes, each matching item receives the shared
        /// settings.
        /// </summary>
        private bool HandleRadiusItemsWithSameIpAndPort()
        {
            if (_btsDevice == null)
            {
                return false;
            }

            var keyToFind = BLMethods.GetRadiusServerKey(Ip, Port.ToString());

            var itemsWithSameKey =
                _btsDevice.RadiusServerItems.
                    FindAll(item => item.GetKey() == keyToFind);

            var shouldAddQuestion = false;
            RadiusServerType pairServerType;

            if (GetValidPairServerTypeIfPossible(_radiusType, out pairServerType))
            {
                if (itemsWithSameKey.Any(item => item.ServerType != pairServerType && item.ServerType != _radiusType))
                {
                    shouldAddQuestion = false;
                }
                else
                {
                    var pairServersCount = itemsWithSameKey.Count(item => item.ServerType == pairServerType);
                    shouldAddQuestion = itemsWithSameKey.Count <= 2 && pairServersCount <= 1;
                }
            }
            else
            {
                shouldAddQuestion = itemsWithSameKey.Count == 0;
            }

            if (!shouldAddQuestion)
            {
                // itemsWithSameKey is non-empty on this path, because the caller found at least
                // one item with the key.
                MessageBoxViewModel.Show(
                    string.Format(GlobalResource.SameRadiusServerTypeIpPort,
                        BLMethods.GetTitleForServerType(itemsWithSameKey[0].ServerType, false)),
                    GlobalResource.RadiusServerConfigTitle);

                return false;
            }

            if (MessageBoxViewModel.Show(
                GlobalResource.MultipleRadiusServersQuestion,
                GlobalResource.RadiusServerConfigTitle,
                System.Windows.MessageBoxButton.YesNo) == System.Windows.MessageBoxResult.No)
            {
                return false;
            }

            foreach (var item in itemsWithSameKey)
            {
                UpdateRadiusServerCollectionItem(item);
            }

            return true;
        }

        /// <summary>
        /// Maps Authentication and Accounting to each other and returns true. For any other type it
        /// returns false and echoes the source type.
        /// </summary>
        private bool GetValidPairServerTypeIfPossible(RadiusServerType sourceType, out RadiusServerType resType)
        {
            var res = true;
            switch (sourceType)
            {
                case RadiusServerType.Authentication:
                    resType = RadiusServerType.Accounting;
                    break;
                case RadiusServerType.Accounting:
                    resType = RadiusServerType.Authentication;
                    break;
                default:
                    res = false;
                    resType = sourceType;
                    break;
            }

            return res;
        }

        /// <summary>
        /// Writes this dialog's timeout, retries and, if IsNeedToOverrideSecret allows, its secret
        /// to the attribute names stored on the item, at the item's own index. Blank attribute
        /// names are skipped.
        /// </summary>
        private void UpdateRadiusServerCollectionItem(RadiusServerCollectionItem item)
        {
            if (!string.IsNullOrEmpty(item.TimeoutMib))
            {
                _device.SetAttributeData(item.TimeoutMib, Timeout, item.Index);
            }

            if (!string.IsNullOrEmpty(item.NumberOfRetriesMib))
            {
                _device.SetAttributeData(item.NumberOfRetriesMib, Retries, item.Index);
            }

            if (!string.IsNullOrEmpty(item.SectretKeyMib) && IsNeedToOverrideSecret())
            {
                _device.SetAttributeData(item.SectretKeyMib, Password, item.Index);
            }
        }

        private bool CreateNewRadiusServerItemIfNeed(out RadiusServerCollectionItem resultItem)
        {
            var needUpdateSeverCollectionItem = false;
            resultItem = null;
            if (_btsDevice == null)
            {
                return needUpdateSeverCollectionItem;
            }

            if (Ip == EMPTY_IP)
            {
                _btsDevice.RadiusServerItems.
                    RemoveAll(item => item.Index == _currentServer.Index && item.ServerType == _currentServer.ServerType);
            }
            else
            {
                var currentServer = _btsDevice.RadiusServerItems.
                    FirstOrDefault(
                        item => item.Index == _currentServer.Index && item.ServerType == _currentServer.ServerType);

                if (currentServer != null)
                {
                    resultItem = (RadiusServerCollectionItem)currentServer.Clone();
                    resultItem.ServerIp = Ip;
                    resultItem.ServerPort = Port.ToString();
                }
                else
                {
                    var item = new RadiusServerCollectionItem(Ip, Port.ToString())
                    {
                        Index = _currentServer.Index,
                        ServerType = _currentServer.ServerType,
                        NumberOfRetriesMib = _currentServer.NumberOfRetriesMib,
                        TimeoutMib = _currentServer.ServerTimeoutMib,
                        SectretKeyMib = _currentServer.SecretMib
                    };

                    resultItem = item;
                    needUpdateSeverCollectionItem = true;

                }
            }

            return needUpdateSeverCollectionItem;
        }

        /// <summary>
        /// Returns true at once for devices that are not BtsCommon. Otherwise it prepares this
        /// server's item and runs the sharing check when another server type already uses the new
        /// IP and port. Only after that does it replace or add the item and update the related
        /// servers.
        /// </summary>
        private bool HandleServersOfOtherTypes()
        {
            if (_btsDevice == null)
            {
                return true;
            }

            RadiusServerCollectionItem itemToProcess;
            var needUpdateSeverCollectionItem = CreateNewRadiusServerItemIfNeed(out itemToProcess);
            var serverKey = BLMethods.GetRadiusServerKey(Ip, Port.ToString());

            //If any Radius server item have an same ip and port handle it first with user notification.
            if (_btsDevice.RadiusServerItems.Any(item => item.GetKey() == serverKey &&
                                                         item.ServerType != _currentServer.ServerType)
                && !HandleRadiusItemsWithSameIpAndPort())
            {
                return false;
            }

            // Removing the old entry before adding the clone keeps one item for each Index and
            // ServerType pair.
            if (!needUpdateSeverCollectionItem && itemToProcess != null)
            {
                _btsDevice.RadiusServerItems.
                        RemoveAll(item => item.Index == itemToProcess.Index
                            && item.ServerType == itemToProcess.ServerType);
            }

            if (itemToProcess != null)
            {
                _btsDevice.RadiusServerItems.Add(itemToProcess);
            }

            return UpdateModelDataForRelatedServers();
        }

        /// <summary>
        /// True when the secret differs from the placeholder, or when the placeholder was typed
        /// into the confirmation field as well. For example, Password equal to the placeholder with
        /// an empty confirmation returns false, so the stored secret is kept.
        /// </summary>
        private bool IsNeedToOverrideSecret()
        {
            return (Password.Equals(GENERAL_PASSWORD) && ConfPassword.Equals(Password)) ||
                    !Password.Equals(GENERAL_PASSWORD);
        }

        /// <summary>
        /// For an Accounting server on a sector device, copies retries, timeout and, when allowed,
        /// the secret to every Radius.Servers entry that matches the server's original IP and port.
        /// Returns false only when the device is not BtsCommon or the server list is null.
        /// </summary>
        private bool UpdateModelDataForRelatedServers()
        {
            if (_btsDevice == null)
            {
                return false;
            }

            var btsSector = _btsDevice as IBtsSector;

            if (btsSector != null && _currentServer.ServerType == RadiusServerType.Accounting)
            {
                var servers = btsSector.Radius.Servers;
                if (servers == null)
                {
                    return false;
                }

                foreach (var server in servers)
                {
                    if (server.Ip == _currentServer.Ip && server.Port == _currentServer.Port)
                    {
                        server.Retries = Retries;
                        server.Timeout = Timeout;

                        if (!string.IsNullOrEmpty(Password) && IsNeedToOverrideSecret())
                        {
                            server.Secret = Password;
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Removes collection items that match the server's type and index. For devices that are
        /// not BtsCommon it does nothing.
        /// </summary>
        private static void DeleteRadiusServerItem(IRadiusServer serverToDelete, IDevice device)
        {
            var btsDevice = device as BtsCommon;
            if (btsDevice != null)
            {
                btsDevice.RadiusServerItems
                    .RemoveAll(item => item.ServerType == serverToDelete.ServerType
                                       && item.Index == serverToDelete.Index);
            }
        }

        private bool IpValidation(string ip, out string errMessage)
        {
            errMessage = string.Empty;

            IPAddress address;
            if (!IPAddress.TryParse(ip, out address))
            {
                errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                return false;
            }

            switch (address.AddressFamily)
            {
                case System.Net.Sockets.AddressFamily.InterNetwork:
                    if (string.IsNullOrEmpty(ip)
                        || ip.Split('.').Length < 4
                        || !IPAddress.TryParse(ip, out address)
                        || ip.Equals("255.255.255.255"))
                    {
                        errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                        return false;
                    }
                    break;
                case System.Net.Sockets.AddressFamily.InterNetworkV6:
                    return true;
            }


            return true;
        }

        /// <summary>
        /// An empty secret gets the enter-password message, or the confirmation message when
        /// errByField is non-empty. Any of ; space * @ ? | # makes the secret invalid.
        /// </summary>
        private bool SecretValidation(string secret, out string errorMsg, string errByField = "")
        {
            errorMsg = string.Empty;

            if (string.IsNullOrEmpty(secret))
            {
                if (errByField.IsNullOrEmpty())
                {
                    errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                }
                else
                {
                    errorMsg = GlobalResource.frmLoginMsg_EnterConfirmPassword;
                }

                return false;
            }

            if (secret.IndexOf(";") != -1 ||
                secret.IndexOf(" ") != -1 ||
                secret.IndexOf("*") != -1 ||
                secret.IndexOf("@") != -1 ||
                secret.IndexOf("?") != -1 ||
                secret.IndexOf("|") != -1 ||
                secret.IndexOf("#") != -1
               )
            {
                errorMsg = GlobalResource.frmLoginMsg_InvalidChars;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Checks that the confirmation is present and equals the secret exactly, case included.
        /// </summary>
        private bool ConfSecretValidation(string secret, string ConfSecret, out string errorMsg)
        {
            errorMsg = string.Empty;

            if (string.IsNullOrEmpty(ConfSecret))
            {
                errorMsg = GlobalResource.frmLoginMsg_EnterConfirmPassword;
                return false;
            }

            if (!ConfSecret.Equals(secret))
            {
                errorMsg = GlobalResource.frmConfirmPasswordMsg;
                return false;
            }

            return true;
        }

        #endregion

        #region Static methods

        #region public static methods

        /// <summary>
        /// Asks for confirmation of the delete, then warns again when a resync is needed or the
        /// server is a Dotx type. Resync is needed when the first list entry is authentication and
        /// the device version supports resync on change, which requires a non-empty list. Only the
        /// IP attribute is written, with 0.0.0.0. After a successful DataReset, the collection item
        /// is removed and the entry is reset to the standard RADIUS ports, 1812 and 1813, with an
        /// empty secret.
        /// </summary>
        internal static void ClearServer(IRadiusServer server, List<IRadiusServer> servers, IDevice device)
        {
            if (MessageBoxViewModel.Show(GlobalResource.DeleteRadiusServer, @"Radius Server",
                System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question) == System.Windows.MessageBoxResult.No)
            {
                return;
            }

            bool resyncOnChangeRequired = (servers[0].IsAuthentication && device.Support.IsResyncOnChangeSupportedByVer);
            if (resyncOnChangeRequired ||
                server.ServerType == RadiusServerType.DotxAccounting ||
                server.ServerType == RadiusServerType.Dotx)
            {


                System.Windows.MessageBoxResult res = MessageBoxViewModel.Show(
                    string.Concat(GlobalResource.multiMsg177, Environment.NewLine, GlobalResource.genMsg_IF_CONTINUE),
                    GlobalResource.frmOptionsMsg_Warning, System.Windows.MessageBoxButton.YesNo);
                if (res == System.Windows.MessageBoxResult.No)
                    return;
            }

            var index = server.Index;

            IPAddress ip;
            IPAddress.TryParse(servers[index - 1].Ip, out ip);

            device.SetAttributeData(server.IpAddrerssMib, "0.0.0.0", index);

            device.SetDataRequest(BLConsts.eMPBLInterrupts.DataReset, e =>
            {
                if (e == null || e.Error != null)
                {
                    MessageBoxViewModel.Show(@"Delete Radius Server failed.", @"MessageBox");
                    return;
                }

                DeleteRadiusServerItem(servers[index - 1], device);

                servers[index - 1].Ip = EMPTY_IP;
                servers[index - 1].Port = 1812;
                servers[index - 1].Secret = string.Empty;
                servers[index - 1].AccountingPort = 1813;
                servers[index - 1].NotifyOnChange();

                if (resyncOnChangeRequired)
                {
                    device.SetAttributeData(MibAttributes.AirResync, "0");
                    device.SetDataRequest(BLConsts.eMPBLInterrupts.Resync);
                }
            }
            );
        }

        #endregion

        #endregion

        #region IDataErrorInfo Members

        /// <summary>
        /// Always empty; errors are reported only for each property through the indexer.
        /// </summary>
        public string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Only Ip, Password and ConfPassword are checked; any other column name returns empty. The
        /// Password check is skipped for existing servers. ConfPassword is compared with the
        /// password only when the server is new and the password is not the placeholder.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                    return string.Empty;

                string errMsg = string.Empty;

                switch (columnName)
                {
                    case "Ip":
                        IpValidation(Ip, out errMsg);
                        break;
                    case "Password":
                        if (IsExistingServer)
                            break;
                        SecretValidation(Password, out errMsg);
                        break;
                    case "ConfPassword":
                        if (!IsExistingServer && !Password.Equals(GENERAL_PASSWORD))
                        {
                            ConfSecretValidation(Password, ConfPassword, out errMsg);
                        }
                        break;
                }

                return errMsg;
            }
        }

        #endregion

        /// <summary>
        /// The full type name doubles as the help topic key.
        /// </summary>
        public string HelpID { get { return GetType().ToString(); } }
    }
}
