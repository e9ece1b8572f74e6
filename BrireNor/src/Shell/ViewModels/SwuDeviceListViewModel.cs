/*
 * Backs an editable list of units queued for software upgrade on top of an
 * ISoftwareUpgradeProvider, and exposes commands to add a unit by hand or from a text file, save
 * the list, remove selected units and open a recovery dialog for one failed unit. Both add paths
 * feed text to AnalizeDeviceList, which turns it into a dictionary keyed by IP, checks it against
 * the provider's current list and asks whether to merge, overwrite or cancel before passing it to
 * the provider. AnalizeDeviceList resets and fills the parse-error fields that its callers read
 * after it returns. Command availability follows provider state: upgrade running, upgrade
 * finished, list size, indirect mode and the package service's recovery support.
 */
using System.Collections;
using System.Diagnostics;
using LogoFX.Infra;
using LogoFX.ViewModels;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using Caliburn.Micro;
using System.IO;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using WmuxDALCommon;
using BrireNor.UpgradeTools;
using BrireNor.Helpers;

namespace BrireNor.Shell.ViewModels
{
	public class SwuDeviceListViewModel : ObjectViewModel<ISoftwareUpgradeProvider>
	{
		/// <summary>
		/// Add commands are disabled, and the file dialog is refused, once the provider already
		/// holds this many devices.
		/// </summary>
		private const int MaxNumberOfSitesToBeUpgraded = 256;
		private readonly ISoftwareUpgradeProvider _swuProvider;
		private readonly ISwuSettings _settings;
        /// <summary>
        /// Both parse-error fields are reset at the start of every AnalizeDeviceList call.
        /// AddDevice and AddFromFileDialog read them only after that call, and the builder is null
        /// until the first call.
        /// </summary>
        private bool _parsingFailure;
        private StringBuilder _parsingFailedStr;

        private PackageServiceProvider _packageService;

		public ISoftwareUpgradeProvider Provider
		{
			get { return _swuProvider; }
		}

		/// <summary>
		/// Only IsRemoveAvailable reads this, as a non-null test. The commands receive their
		/// selection as the command parameter.
		/// </summary>
		public object SelectedItemOrItems { private get; set; }

		public ICommand ShowAddFromFileCommand
		{
			get
			{
				// Each get builds a new command, and its availability comes from
				// IsShowAddAvailable.
				return ActionCommand
					.When(IsShowAddAvailable)
					.Do(AddFromFileDialog);
			}
		}

		public ICommand ShowAddCommand
		{
			get
			{
				return ActionCommand
					.When(IsShowAddAvailable)
					.Do(ShowAddDeviceDialog);
			}
		}

		/// <summary>The unit that Add takes by hand (shown while the provider's IsAddDeviceEnabled is set).</summary>
		public string NewDeviceAddress { get; set; }

		public string NewDeviceCommunity { get; set; }

		public ICommand AddDeviceCommand
		{
			get
			{
				return ActionCommand
					.When(IsShowAddAvailable)
					.Do(AddDevice);
			}
		}

		public ICommand SaveListCommand
		{
			get
			{
				// Saving is offered only while the provider lists at least one device.
				return ActionCommand
					.When(() => _swuProvider.DevicesForSwu.Count > 0)
					.Do(SaveListDialog);
			}
		}

		public ICommand RemoveCommand
		{
			get
			{
				return ActionCommand<IEnumerable<object>>
					.When(IsRemoveAvailable)
					.Do(RemoveSelectedDevice);
			}
		}

		public ICommand StartRecoveryCommand
		{
			get
			{
                // Availability is also re-checked when a property change named
                // SelectedDeviceFailed is raised on this view model.
                return ActionCommand<IEnumerable<object>>
                    .When(IsRecoveryAvailable)
                    .Do(ExecuteRecovery)
                    .RequeryOnPropertyChanged(this, "SelectedDeviceFailed");
			}
		}

        public SwuDeviceListViewModel(ISoftwareUpgradeProvider swuProvider, PackageServiceProvider packageService) : base(swuProvider)
        {
			_swuProvider = swuProvider;
            // The settings resolved here supply and remember the folder used by the open and save
            // dialogs.
            _settings = IoC.Get<ISwuSettings>();
            _packageService = packageService;
        }

		private void ShowAddDeviceDialog()
		{
		    // This only sets the provider flag. The add-device input is driven by that flag (AddDevice).
		    _swuProvider.IsAddDeviceEnabled = true;
		}

		/// <summary>The unit typed by hand is added as a line of a device list file: "address,community".</summary>
		private void AddDevice()
		{
			Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = true; });
			// A null address or community joins as empty text: a null address with community
			// "public" gives ",public". Its first field does not parse as an IP, so the line is
			// reported in the parse-error message.
			if (!AnalizeDeviceList(NewDeviceAddress + "," + NewDeviceCommunity))
			{
				// The loading flag is cleared here only on a false result, meaning the user
				// cancelled or a merge left nothing new. On true it stays set.
				Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = false; });
			}
			// This message lists the rejected lines and appears after the valid lines have already
			// been handed to the provider.
			if (_parsingFailure)
			{
				MessageBoxViewModel.Show(_parsingFailedStr.ToString(), GlobalResource.swuTxtSwuTitle, MessageBoxButton.OK, MessageBoxImage.None, false, null);
			}
		}

		/// <summary>Saves the list as a device list file, which "Add from file..." reads back.</summary>
		private void SaveListDialog()
		{
			var sfd = new SaveFileDialog()
				{
					Filter = "Device list file |*.txt",
					InitialDirectory = _settings.SwuConfigFolder
				};
			// ShowDialog returns a nullable bool. Any value other than true leaves the file and
			// the remembered folder untouched.
			if (sfd.ShowDialog() != true)
			{
				return;
			}
			// Remembering the folder makes the next open or save dialog start there.
			_settings.SwuConfigFolder = Path.GetDirectoryName(sfd.FileName);
			_swuProvider.SaveDeviceConfiguration(sfd.FileName);
		}

		private bool IsShowAddAvailable()
		{
			// No additions are allowed while an upgrade runs or after one has finished.
			if (_swuProvider.IsSwuInProcess || _swuProvider.IsAfterSwu)
			{
				return false;
			}

			return _swuProvider.DevicesForSwu.Count < MaxNumberOfSitesToBeUpgraded;
		}

		private bool IsRemoveAvailable(IEnumerable<object> arg)
		{
            if (_swuProvider.IsSwuInProcess || _swuProvider.IsAfterSwu)
			{
				return false;
			}

			// The argument is ignored, and the selection property decides instead.
			return SelectedItemOrItems != null && _swuProvider.DevicesForSwu.Count > 0;
		}

        private void RemoveSelectedDevice(IEnumerable<object> objList)
        {
            try
            {
                // Selected items that are not IDeviceForSwu are skipped. An exception stops the
                // remaining removals and is only logged.
                objList.ToList()
                    .OfType<IDeviceForSwu>()
                    .ForEach(device =>
                             {
                                 RemoveSingleDevice(device);
                             });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        private void RemoveSingleDevice(IDeviceForSwu device)
        {
            _swuProvider.RemoveDevice(device);

            // Recovery data lives only on the concrete SoftwareUpgradeProvider. Every recovery
            // item with the device's IP is dropped so recovery can't be offered for a removed
            // unit.
            var softwareUpgradeProvider = _swuProvider as SoftwareUpgradeProvider;
            if (softwareUpgradeProvider != null)
            {
                softwareUpgradeProvider.RecoveryDataItems.RemoveAll(item => item.Ip == device.IpAddress);
            }
        }

		private void AddFromFileDialog()
		{
            // The cap is checked before the dialog opens, so the user gets the message without
            // choosing a file.
            if (_swuProvider.DevicesForSwu.Count >= MaxNumberOfSitesToBeUpgraded)
            {
                MessageBoxViewModel.Show(GlobalResource.ERROR_3012_MaximumNumberAchieved, "MessageBox", MessageBoxButton.OK, MessageBoxImage.None, false, null);
                return;
            }

			var ofd = new OpenFileDialog()
				{
					CheckFileExists = true,
				    Filter = "Device list file |*.txt",
				    InitialDirectory = _settings.SwuConfigFolder
				};

			var result = ofd.ShowDialog();

			if (result != true)
			{
				return;
			}

            // The loading flag is raised before the file is read. This method clears it only when
            // the file cannot be read, or AnalizeDeviceList returns false or throws.
            Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = true; });

            string filePathName = ofd.FileName;
            // The folder is remembered even if reading the file later fails.
            _settings.SwuConfigFolder = Path.GetDirectoryName(filePathName);

            try
            {
                // A read failure lands in the catch, which only logs it and clears the loading
                // flag, so the user sees no message.
                string deviceConfig = File.ReadAllText(filePathName);
                var result2 = AnalizeDeviceList(deviceConfig);
                if (!result2)
                {
                    Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = false; });
                    
                }
                if (_parsingFailure)
                {
                     MessageBoxViewModel.Show(_parsingFailedStr.ToString(), GlobalResource.swuTxtSwuTitle, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = false; });
            }
		}

        /// <summary>
        /// Checks whether Recovery button should be enabled or not
        /// </summary>
        /// <remarks>
        /// When only a single TCU is selected and this TCU is failed
        /// </remarks>
        /// <param name="arg">IEnumerable of selected items</param>
        /// <returns>True if Recovery button should be enabled</returns>
        private bool IsRecoveryAvailable(IEnumerable<object> arg)
        {
            if (arg == null)
            {
                return false;
            }

            // The selection is materialised once so the count and index below use the same items.
            var selectedItems = arg.ToList();

            if (selectedItems.Count() != 1)
            {
                GlobalMethods.Log("IsRecoveryAvailable : " + selectedItems.Count(), false);
                return false;
            }

            if (_swuProvider.IsSwuInProcess)
            {
                GlobalMethods.Log("IsRecoveryAvailable IsSwuInProcess: " + _swuProvider.IsSwuInProcess, false);
                return false;
            }

            // Recovery is never offered in indirect mode or for an empty list.
            if (_swuProvider.DevicesForSwu.Count == 0 || _swuProvider.IsIndirectMode)
            {
                GlobalMethods.Log("IsRecoveryAvailable _swuProvider.DevicesForSwu.Count" + _swuProvider.DevicesForSwu.Count, false);
                return false;
            }

            if (!_packageService.RecoverySupported)
            {
                GlobalMethods.Log("IsRecoveryAvailable _packageService.RecoverySupported false", false);
                return false;
            }

            
            // Only SNMP-based devices can be recovered.
            var selectedDevice = selectedItems[0] as ISnmpBasedDeviceForSwu;

            if (selectedDevice == null)
            {
                GlobalMethods.Log("IsRecoveryAvailable not ISnmpBasedDeviceForSwu", false);
                return false;
            }

            var status = selectedDevice.Status;

            // The raw status is mapped to a category, and only the error category enables
            // recovery.
            SwuStatusCategories statusCategory = SwuProcessHelper.GetStatusCategory(status);

            bool result = statusCategory == SwuStatusCategories.ErrorCategory;

            var logStr = result ? "IsRecoveryAvailable passed" : "IsRecoveryAvailable : status " + status;

            GlobalMethods.Log(logStr, false);

            return result;
        }

        /// <summary>
        /// Executes Recovery - shows recovery dialog
        /// </summary>
        /// <param name="objList">Selected item or list of selected items</param>
        private void ExecuteRecovery(IEnumerable<object> objList)
        {
            try
            {
                // Only the first IDeviceForSwu in the selection is used. If there is none, First
                // throws and the catch below logs it.
                var deviceToRecover = objList.ToList().OfType<IDeviceForSwu>().First();

                var softwareUpgradeProvider = _swuProvider as SoftwareUpgradeProvider;

                if (deviceToRecover == null ||
                    softwareUpgradeProvider == null)
                {
                    GlobalMethods.Log("Cannot execute recovery.", false);
                    return;
                }

                // The recovery record is matched by its Ip against the device's IpAddress, and the
                // first match wins.
                var recoveryItem = softwareUpgradeProvider.RecoveryDataItems.FirstOrDefault(item => item.Ip == deviceToRecover.IpAddress);

                if (recoveryItem == null)
                {
                    GlobalMethods.Log("Cannot execute recovery.", false);
                    return;
                }

                var swuRecoveryViewModel = new SwuDeviceRecoveryViewModel(recoveryItem);

                // The recovery dialog is modal, so this call returns only after it closes.
                IoC.Get<IWindowManager>().ShowDialog(swuRecoveryViewModel);
            }
            catch (Exception ex)
            {
                GlobalMethods.Log("Cannot execute recovery - exception", false);
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Returns false only when the user cancels the duplicate prompt or a merge leaves nothing
        /// new. Otherwise it returns true, including when no valid line was found, in which case it
        /// clears the loading flag itself.
        /// </summary>
        private bool AnalizeDeviceList(string deviceConfig)
        {
            _parsingFailure = false;
            // Stripping carriage returns lets Windows and Unix line endings split the same way.
            var ipStrings = deviceConfig.Replace("\r", "").Split('\n').ToList();
            var configDict = new Dictionary<string, BLConsts.IpCommunityPair>();
            var dictKeys = new List<string>();
            var duplicateStr = new StringBuilder();
            _parsingFailedStr = new StringBuilder();

            _parsingFailedStr.Append("One or more devices were not added due to parsing error").Append(
                Environment.NewLine).Append(Environment.NewLine);

            duplicateStr.Append("The following IP Addresses are already in list:").Append(Environment.NewLine);
            var dupsExistFlag = false;

            foreach (string ipString in ipStrings)
            {

                IPAddress ip;

                // Only truly empty lines are skipped. A line of spaces fails the IP parse and is
                // reported.
                if (ipString.Equals(string.Empty)) // empty
                    continue;

                var ipComm = ipString.Split(',');

                // Lines starting with "//" are comments.
                if (ipString.StartsWith("//"))
                    continue;

                if (ipComm.Length < 1 || !IPAddress.TryParse(ipComm[0], out ip))
                {
                    if (!string.IsNullOrEmpty(ipString))
                    {
                        _parsingFailure = true;
                        _parsingFailedStr.Append(ipString).Append(Environment.NewLine);
                    }
                    continue;
                }

                string community = ipComm.Length >= 2 ? ipComm[1] : string.Empty;
                string user = ipComm.Length >= 3 ? ipComm[2] : string.Empty;
                string password = ipComm.Length >= 4 ? ipComm[3] : string.Empty;

                string authModeStr = ipComm.Length >= 5 ? ipComm[4] : string.Empty;
                GlobalConsts.AuthenticationMode authMode;
                // Mode names match case-insensitively, and a missing or unknown name falls back to
                // NoAuthNoPriv.
                if (!Enum.TryParse(authModeStr, true, out authMode))
                {
                    authMode = GlobalConsts.AuthenticationMode.NoAuthNoPriv;
                }

                string privModeStr = ipComm.Length >= 6 ? ipComm[5] : string.Empty;
                GlobalConsts.SnmpV3PrivacyMode privMode;
                if (!Enum.TryParse(privModeStr, true, out privMode))
                {
                    privMode = GlobalConsts.SnmpV3PrivacyMode.NoAuthNoPriv;
                }


                if (!configDict.Keys.Any(a => a.Equals(ip.ToString())))
                    configDict.Add(ip.ToString(), new BLConsts.IpCommunityPair(ip.ToString(), community, user, password,  authMode, privMode, GlobalConsts.SnmpMode.NotSet));

                bool hasDups;

                // In indirect mode, duplicates are matched against each device's OriginalIp
                // instead of its IpAddress.
                if (IoC.Get<ISwuSettings>().IndirectSoftwareUpgrade)
                {
                    hasDups = _swuProvider.DevicesForSwu.Any(a => a.OriginalIp.Equals(ip.ToString()));
                }
                else
                {
                    hasDups = _swuProvider.DevicesForSwu.Any(a => a.IpAddress.Equals(ip.ToString()));
                }

                // Each duplicate line is listed in the prompt, while dictKeys keeps each duplicate
                // IP once for removal on merge.
                if (hasDups)
                {
                    duplicateStr.Append(ip).Append(Environment.NewLine);
                    dupsExistFlag = true;
                    if (!dictKeys.Any(a => a.Equals(ip.ToString())))
                        dictKeys.Add(ip.ToString());
                }
            }

            if (dupsExistFlag)
            {
                duplicateStr.Append(Environment.NewLine).Append("Would you like to merge IPs or overwrite existing.");
                duplicateStr.Append(Environment.NewLine).Append("Press Yes to merge or No to overwrite.");
                duplicateStr.Append(Environment.NewLine).Append(Environment.NewLine);


                // Yes keeps the existing devices and adds only the new IPs. No clears the
                // provider's list and adds the whole parsed set, duplicates included. Cancel adds
                // nothing.
                var result = MessageBoxViewModel.Show(duplicateStr.ToString(), GlobalResource.swuTxtSwuTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.None, false, null);
                if (result == MessageBoxResult.Yes)
                {
                    dictKeys.ForEach(a => configDict.Remove(a));
                    if (configDict.Count > 0)
                    {
                        AddDevicesForSwuAsync(configDict);
                    }
                    else
                    {
                        // A false result here tells the caller to clear the loading flag, since
                        // nothing was added.
                        return false;
                    }
                }
                else if (result == MessageBoxResult.No)
                {
                    _swuProvider.RemoveAllDevices();
                    AddDevicesForSwuAsync(configDict);
                }
                else if (result == MessageBoxResult.Cancel)
                {
                    return false;
                }
                return true;
            }

            // Without duplicates, every valid line is added without asking.
            if (configDict.Keys.Any())
            {
                AddDevicesForSwuAsync(configDict);
            }
            else
            {
                Dispatch.OnUiThread(() => { _swuProvider.IsLoadingDevices = false; });
            }
            return true;
        }

        private void AddDevicesForSwuAsync(Dictionary<string, BLConsts.IpCommunityPair> configDict)
        {
           // The parsed dictionary goes straight to the provider's AddDevicesForSwu. This is the
           // only place text-derived devices reach the provider.
           _swuProvider.AddDevicesForSwu(configDict);
        }
    }
}
