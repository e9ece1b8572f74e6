// file:	Dialogs\ViewModels\UploadMobilitySettingsViewModel.cs
//
// summary:	Implements the upload mobility settings view model class
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;
    using Caliburn.Micro;
    using LogoFX.Async;
    using LogoFX.Infra;
    using Microsoft.Win32;

    using WmuxCommonCS;
    using static WmuxCommonCS.BLConsts;

    using WmuxDALCommon;

    using WmuxDALIntefaces;

    using BraveRo.Dialogs.ViewModels;
    using System.Collections;
    using System.Collections.Specialized;
    using System.IO;

    /// <summary>
    /// Upload mobility settings view model.
    /// </summary>
    public class UploadMobilitySettingsViewModel : Screen, IDisposable, IMultiWindowItem, IHaveHelpId
    {
        /// <summary>
        /// The bts list file name.
        /// </summary>
        private string _btsListFileName; // bts list file name

        /// <summary>
        /// The mobility settings file name.
        /// </summary>
        private string _mobilitySettingsFileName;

        /// <summary>
        /// The mobility settings.
        /// </summary>
        private IMobilitySettings _mobilitySettings;

        /// <summary>
        /// The sector.
        /// </summary>
        private ISector _sector;

        /// <summary>
        /// The settings.
        /// </summary>
        private IRuntimeSettings _settings;

        /// <summary>
        /// True if this is busy, false if not.
        /// </summary>
        private bool _isBusy;

        /// <summary>
        /// Number of mobility devices to register. This value is recalculated for each uploaded device.
        /// </summary>
        private int _mobilityCount;

        /// <summary>
        /// True if is add device visible, false if not.
        /// </summary>
        private bool _isAddDeviceVisible;

        /// <summary>
        /// The add ip address.
        /// </summary>
        private string _addIpAddress;

        /// <summary>
        /// The add community.
        /// </summary>
        private string _addCommunity;

        /// <summary>
        /// The window key.
        /// </summary>
        private WindowKey _windowKey;

        /// <summary>
        /// The mobility settings service.
        /// </summary>
        private IMobilitySettingsService _mobilitySettingsService;

        /// <summary>
        /// True if this is on top, false if not.
        /// </summary>
        private bool _isOnTop;

        /// <summary>
        /// Gets the bts collection.
        /// </summary>
        ///
        /// <value> The bts collection. </value>
        public ObservableCollection<IBtsUploadConfiguration> BtsCollection { get; private set; }

        /// <summary>
        /// Gets or sets the name of the BTS list file.
        /// </summary>
        ///
        /// <value> The name of the BTS list file. </value>
        public string BtsListFileName
        {
            get { return _btsListFileName; }
            set
            {
                _btsListFileName = value;
                this.NotifyOfPropertyChange(() => BtsListFileName);
            }
        }

        /// <summary>
        /// Gets or sets the mobility settings.
        /// </summary>
        ///
        /// <value> The mobility settings. </value>
        public IMobilitySettings MobilitySettings
        {
            get { return _mobilitySettings; }
            set
            {
                _mobilitySettings = value;
                this.NotifyOfPropertyChange(() => MobilitySettings);
            }
        }

        /// <summary>
        /// Gets or sets the name of the mobility settings file.
        /// </summary>
        ///
        /// <value> The name of the mobility settings file. </value>
        public string MobilitySettingsFileName
        {
            get { return _mobilitySettingsFileName; }
            set
            {
                _mobilitySettingsFileName = value;
                this.NotifyOfPropertyChange(() => MobilitySettingsFileName);
            }
        }

        /// <summary>
        /// Gets the number of mobility.
        /// </summary>
        ///
        /// <value> The total number of mobility. </value>
        public string MobilityCount
        {
            get
            {
                // Returns an empty string rather than "0" until a settings file is loaded, so
                // nothing shows before that.
                if (MobilitySettings != null)
                {
                    int count = 0;
                    // Sums Count over the MOBILITY levels only. For example, levels of 3 and 2
                    // show "5".
                    MobilitySettings.MobilityTypeSettings[MobilityTypes.MOBILITY].Apply(
                        level => { count += level.Count; });
                    return count.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Gets the number of nomadic.
        /// </summary>
        ///
        /// <value> The total number of nomadic. </value>
        public string NomadicCount
        {
            get
            {
                if (MobilitySettings != null)
                {
                    int count = 0;
                    MobilitySettings.MobilityTypeSettings[MobilityTypes.NOMADIC].Apply(
                        level => { count += level.Count; });
                    return count.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is add device visible.
        /// </summary>
        ///
        /// <value> True if is add device visible, false if not. </value>
        public bool IsAddDeviceVisible
        {
            get { return _isAddDeviceVisible; }
            set
            {
                _isAddDeviceVisible = value;
                this.NotifyOfPropertyChange(() => IsAddDeviceVisible);
            }
        }

        /// <summary>
        /// Gets or sets the add IP address.
        /// </summary>
        ///
        /// <value> The add IP address. </value>
        public string AddIpAddress
        {
            get { return _addIpAddress; }
            set
            {
                _addIpAddress = value;
                this.NotifyOfPropertyChange(() => AddIpAddress);
            }
        }

        /// <summary>
        /// Gets or sets the add community.
        /// </summary>
        ///
        /// <value> The add community. </value>
        public string AddCommunity
        {
            get { return _addCommunity; }
            set
            {
                _addCommunity = value;
                this.NotifyOfPropertyChange(() => AddCommunity);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is busy.
        /// </summary>
        ///
        /// <value> True if this instance is busy, false if not. </value>
        public bool IsBusy
        {
            get
            {
                return _isBusy;
            }

            set
            {
                _isBusy = value;
                this.NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// Gets the help id.
        /// </summary>
        ///
        /// <value> The help id. </value>
        public string HelpID
        {
            get { return this.GetType().ToString(); }
        }

        /// <summary>
        /// Gets the start command.
        /// </summary>
        ///
        /// <value> The start command. </value>
        public ICommand StartCommand
        {
            get
            {
                return ActionCommand
                    .When(() => this.IsStartEnabled())
                    .Do(() => this.UploadMobilitySettingsToDevices())
                    .RequeryOnPropertyChanged(this)
                    .RequeryOnCollectionChanged(BtsCollection);
            }
        }

        /// <summary>
        /// Gets the stop command.
        /// </summary>
        ///
        /// <value> The stop command. </value>
        public ICommand StopCommand
        {
            get
            {
                return ActionCommand
                    .When(() => this.IsBusy)
                    .Do(() => this.StopUploadOperation())
                    .RequeryOnPropertyChanged(this);
            }
        }

        /// <summary>
        /// Gets the cancel command.
        /// </summary>
        ///
        /// <value> The cancel command. </value>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(() => this.TryClose());
            }
        }

        /// <summary>
        /// Gets the show add command.
        /// </summary>
        ///
        /// <value> The show add command. </value>
        public ICommand ShowAddCommand
        {
            get
            {
                return ActionCommand.Do(() => this.IsAddDeviceVisible = true);
            }
        }

        /// <summary>
        /// Gets the hide add command.
        /// </summary>
        ///
        /// <value> The hide add command. </value>
        public ICommand HideAddCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                    {
                        this.AddIpAddress = string.Empty;
                        this.AddCommunity = string.Empty;
                        this.IsAddDeviceVisible = false;
                    });
            }
        }

        /// <summary>
        /// Gets the add command.
        /// </summary>
        ///
        /// <value> The add command. </value>
        public ICommand AddCommand
        {
            get
            {
                return ActionCommand.Do(() => this.AddManuallyDeviceToCollection());
            }
        }

        /// <summary>
        /// Gets the remove command.
        /// </summary>
        ///
        /// <value> The remove command. </value>
        public ICommand RemoveCommand
        {
            get
            {
                return ActionCommand<IList>
                    .When(selectedItems => selectedItems != null && selectedItems.Count > 0).Do(selectedItems =>
                        {
                            List<IBtsUploadConfiguration> deleteItems = new List<IBtsUploadConfiguration>();
                            // Copies the selected items before removing them, because the
                            // selection list can change while BtsCollection is being edited.
                            deleteItems.AddRange(((IEnumerable)selectedItems).Cast<IBtsUploadConfiguration>());
                            deleteItems.ForEach(bts =>
                                {
                                    // Each removed device is disposed before it leaves the
                                    // collection, matching what Dispose does for the devices that
                                    // remain.
                                    bts.Dispose();
                                    BtsCollection.Remove(bts);
                                });
                        });
            }
        }

        /// <summary>
        /// Gets the open hbs list file command.
        /// </summary>
        ///
        /// <value> The open hbs list file command. </value>
        public ICommand OpenHbsListFileCommand
        {
            get
            {
                return ActionCommand.Do(() => this.OpenHbsListFile());
            }
        }

        /// <summary>
        /// Gets the open mobility settings file command.
        /// </summary>
        ///
        /// <value> The open mobility settings file command. </value>
        public ICommand OpenMobilitySettingsFileCommand
        {
            get
            {
                return ActionCommand.Do(() => this.OpenMobilitySettingsFile());
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:UploadMobilitySettingsViewModel"/> class.
        /// </summary>
        public UploadMobilitySettingsViewModel(WindowKey windowKey)
        {
            this._windowKey = windowKey;
            this._sector = IoC.Get<IDataAccess>().Sector;
            this._settings = IoC.Get<IRuntimeSettings>();
            this.BtsCollection = new ObservableCollection<IBtsUploadConfiguration>();
            this.BtsCollection.CollectionChanged += BtsCollectionChanged;

            // The window starts with the current sector's station, using the read-write community
            // from the runtime settings.
            string ipAddress = _sector.Bts.IpParams.IPAddress;
            IpCommunityPair pair = new IpCommunityPair() { Ip = ipAddress, Community = this._settings.ReadWriteCommunity };
            List<IpCommunityPair> ipCommunityList = new List<IpCommunityPair>() { pair };
            IoC.Get<IDataAccess>().GetBtsUploadConfigurationList(ipCommunityList).Apply(bts =>
                {
                    this.BtsCollection.Add(bts);
                });
        }

        /// <summary>
        /// Raises the activate event.
        /// </summary>
        protected override void OnActivate()
        {
            this.DisplayName = GlobalResource.UploadMobilitySettingsWindowTitle;
        }

        /// <summary>
        /// Is start enabled.
        /// </summary>
        ///
        /// <returns>   True if start enabled, false if not. </returns>
        private bool IsStartEnabled()
        {
            return this._mobilitySettings != null && BtsCollection.Count > 0 && !IsBusy;
        }

        /// <summary>
        /// Uploads the mobility settings to devices.
        /// </summary>
        private void UploadMobilitySettingsToDevices()
        {
            if (this._mobilitySettings == null)
            {
                return;
            }

            // Only devices that passed ValidateDevice are uploaded. The list is a copy, so later
            // edits to BtsCollection do not change the running batch.
            var devices = BtsCollection.Where(bts => bts.IsValid).ToList();
            if (devices.Count == 0)
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                    GlobalResource.UploadErrorNoValidDevices, 
                    this.DisplayName,
                    MessageBoxButton.OK, 
                    MessageBoxImage.Hand);
                return;
            }

            // IsBusy disables Start, enables Stop and makes closing ask for confirmation. It is
            // cleared only by the final callback or by StopUploadOperation.
            this.IsBusy = true;
            this.ApplyMobilitySettings(devices, 
                (response) =>
                {
                    this.IsBusy = false;
                });
        }

        /// <summary>
        /// Applies the mobility settings to device list recursively.
        /// </summary>
        private void ApplyMobilitySettings(List<IBtsUploadConfiguration> devices, ResultCallback<bool> callback)
        {
            // Ends the chain when no devices remain or IsBusy has been cleared by Stop or close;
            // the callback gets the current IsBusy, so it is false after a stop. The device being
            // worked on still finishes its own requests, and the check only takes effect before
            // the next device starts.
            if (devices.Count == 0 || !this.IsBusy)
            {
                callback.Invoke(new AsyncResponceEventArgs<bool>(this.IsBusy));
                return;
            }

            if (this._mobilitySettingsService == null)
            {
                this._mobilitySettingsService = new MobilitySettingsService();
            }

            // Takes the next device off the front of the shared list, so every later call sees one
            // fewer. Each asynchronous callback below calls this method again, which walks the
            // list one device at a time and never uploads to two devices at once.
            IBtsUploadConfiguration device = devices.First();
            devices.Remove(device);
            // The count is recalculated for every device from all mobility types, not only
            // MOBILITY. For example, MOBILITY levels of 3 and 2 plus a NOMADIC level of 4 give 9.
            this._mobilityCount = 0;
            _mobilitySettings.MobilityTypeSettings.Keys.Apply(
                type =>
                {
                    this._mobilitySettings.MobilityTypeSettings[type].ForEach(
                        level =>
                        {
                            this._mobilityCount += level.Count;
                        });
                });
            device.Status = UploadMobilitySettingsStatus.UPLOAD_IN_PROGRESS;
            // First asks the device which mobility devices are already registered, so they can be
            // deregistered before the new set is registered.
            device.GetDataRequest(eMPBLInterrupts.BL_GET_REGISTERED_MOBILITY_DEVICES_BUNDLE, result =>
            {
                // A failed request marks only this device as failed and moves on to the next, so
                // one unreachable station does not stop the batch.
                if (result.Error != null)
                {
                    device.Status = UploadMobilitySettingsStatus.UPLOAD_DID_NOT_SUCCEED;
                    this.ApplyMobilitySettings(devices, callback);
                    return;
                }

                // Any data object that is not a List<Int32> is treated as a wrong response. This
                // also catches a null data object, because "is" returns false for null.
                if (!(result.Responce.DataObject is List<Int32>))
                {
                    device.Status = UploadMobilitySettingsStatus.UPLOAD_WRONG_RESPONSE;
                    this.ApplyMobilitySettings(devices, callback);
                    return;
                }

                List<Int32> serialNumbersToBeDeleted = result.Responce.DataObject as List<Int32>;

                this._mobilitySettingsService.DeregisterMobilityDevices(device, serialNumbersToBeDeleted, success =>
                {
                    // If deregistration fails, the device keeps UPLOAD_IN_PROGRESS because no
                    // other status is set on this path, and the chain moves on.
                    if (!success)
                    {
                        this.ApplyMobilitySettings(devices, callback);
                        return;
                    }

                    this._mobilitySettingsService.RegisterMobilityDevices(this.MobilitySettings, device, this._mobilityCount, 1, registerSuccess =>
                    {
                        // On a failed register the status is likewise left unchanged, and the
                        // chain still continues.
                        if (registerSuccess)
                        {
                            device.Status = UploadMobilitySettingsStatus.DONE_SUCCESSFULLY;
                        }

                        this.ApplyMobilitySettings(devices, callback);
                    });
                });
            });
        }

        /// <summary>
        /// Stops the upload operation.
        /// </summary>
        private void StopUploadOperation()
        {
            this.IsBusy = false;
        }

        /// <summary>
        /// Opens the hbs list file.
        /// </summary>
        private void OpenHbsListFile()
        {
            OpenFileDialog dlg = new OpenFileDialog
            {
                AddExtension = true,
                CheckFileExists = true,
                DefaultExt = "*.txt",
                Filter = "HBS list (*.txt)|*.txt"
            };

            var res = dlg.ShowDialog();
            if (res != true || string.IsNullOrEmpty(dlg.FileName))
            {
                return;
            }

            this.BtsListFileName = dlg.FileName;
            var deviceList = File.ReadAllLines(this.BtsListFileName);
            var ipCommunityList = new List<IpCommunityPair>();
            deviceList.Apply(btsUnit =>
                {
                    // Each line must be exactly "ip community" separated by spaces. Blank lines,
                    // lines with one field and lines with three or more fields are skipped without
                    // any message.
                    var btsDetail = btsUnit.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    if (btsDetail.Length != 2)
                    {
                        return;
                    }

                    string ip = btsDetail[0].Trim();
                    string community = btsDetail[1].Trim();
                    if (string.IsNullOrEmpty(ip) || string.IsNullOrEmpty(community))
                    {
                        return;
                    }

                    ipCommunityList.Add(new IpCommunityPair { Ip = ip, Community = community });
                });
            
            // remove duplicates devices
            BtsCollection.Apply(bts =>
                {
                    var pair = new IpCommunityPair { Ip = bts.IpParams.IPAddress, Community = bts.CommunityString };
                    if (ipCommunityList.Contains(pair))
                    {
                        ipCommunityList.Remove(pair);
                    }
                });

            IoC.Get<IDataAccess>().GetBtsUploadConfigurationList(ipCommunityList).Apply(bts =>
                {
                    this.BtsCollection.Add(bts);
                });
        }

        /// <summary>
        /// Opens the mobility settings file.
        /// </summary>
        private void OpenMobilitySettingsFile()
        {
            OpenFileDialog dlg = new OpenFileDialog
            {
                AddExtension = true,
                CheckFileExists = true,
                DefaultExt = "*.mob",
                Filter = "Mobility Settings (*.mob)|*.mob"
            };

            var res = dlg.ShowDialog();
            if (res != true || string.IsNullOrEmpty(dlg.FileName))
            {
                return;
            }

            try
            {
                var settings = this._sector.GetMobilitySettingsFromEncryptedFile(dlg.FileName);
                // A revision below 1 is treated like an unreadable file and shows the same
                // incompatibility message. The current settings are replaced only after this check
                // passes.
                if (settings.Revision < 1)
                {
                    throw new Exception();
                }
                this.MobilitySettingsFileName = dlg.FileName;
                this.MobilitySettings = settings;
                this.NotifyOfPropertyChange(() => MobilityCount);
                this.NotifyOfPropertyChange(() => NomadicCount);
            }
            catch (Exception)
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                    GlobalResource.MobilitySettingFileNotCompatiable, DisplayName, MessageBoxButton.OK, MessageBoxImage.Hand);
                return;
            }

            // Every listed device is checked again against the new file, which can set or clear
            // the statuses left by the previous file.
            BtsCollection.Apply(this.ValidateDevice);
            Directory.SetCurrentDirectory("C:\\");
        }

        /// <summary>
        /// Adds a manually device to collection.
        /// </summary>
        private void AddManuallyDeviceToCollection()
        {
            var ipValue = GlobalMethods.GetIpValue(AddIpAddress);
            if (ipValue == null)
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                    GlobalResource.frmLoginMsg_BadFormat, 
                    GlobalResource.genTxtError, 
                    MessageBoxButton.OK,
                    MessageBoxImage.None);
                return;
            }

            List<IpCommunityPair> ipCommunityList = new List<IpCommunityPair>() 
            { 
                new IpCommunityPair()
                {
                    Ip = AddIpAddress, Community = AddCommunity
                }
            };

            // Duplicates are matched by IP only, so the same IP with another community is still
            // refused. This differs from the file import, which matches IP and community together.
            if (!BtsCollection.Any(bts => bts.IpParams.IPAddress == AddIpAddress))
            {
                // all well, add it
                IoC.Get<IDataAccess>().GetBtsUploadConfigurationList(ipCommunityList).Apply(bts =>
                    {
                        this.BtsCollection.Add(bts);
                    });
                this.IsAddDeviceVisible = false;
                this.AddIpAddress = string.Empty;
                this.AddCommunity = string.Empty;
            }
            else
            {
                // device exists
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                    GlobalResource.DeviceExists, 
                    GlobalResource.genTxtError, 
                    MessageBoxButton.OK,

                    MessageBoxImage.None);
            }
        }

        /// <summary>
        /// Validates the device.
        /// </summary>
        private void ValidateDevice(IBtsUploadConfiguration device)
        {
            // Removes any pending IsValid watch, so a device checked here is not checked again
            // just because its own IsValid is set below.
            BindNotifier.UnNotifyOn(device, "IsValid");
            if (this._mobilitySettings == null)
            {
                return;
            }

            // validate the version
            if (device.IsValid && 
                (device.Product.MajorVersion < this._mobilitySettings.MajorAgentVersion ||
                (device.Product.MajorVersion == this._mobilitySettings.MajorAgentVersion && device.Product.MinorVersion < this._mobilitySettings.MinorAgentVersion)))
            {
                device.Status = UploadMobilitySettingsStatus.PRODUCT_VERSION_MISMATCH;
                device.IsValid = false;
            }
            else if (device.IsValid && 
                (device.Product.MajorVersion > this._mobilitySettings.MajorAgentVersion ||
                (device.Product.MajorVersion == this._mobilitySettings.MajorAgentVersion && device.Product.MinorVersion > this._mobilitySettings.MinorAgentVersion)))
            {
                device.Status = UploadMobilitySettingsStatus.DEVICE_HAS_HIGHER_VERSION;
            }
            else if ((device.IsValid && device.Status.Equals(UploadMobilitySettingsStatus.DEVICE_HAS_HIGHER_VERSION)) || 
                (!device.IsValid && device.Status.Equals(UploadMobilitySettingsStatus.PRODUCT_VERSION_MISMATCH)))
            {
                device.Status = UploadMobilitySettingsStatus.OK;
                device.IsValid = true;
            }

            // validate the mobility
            if (this._mobilitySettings.MobilityTypeSettings[MobilityTypes.MOBILITY].Any(level => level.Count > 0) && device.IsValid && !device.Product.IsMobilityEnabled)
            {
                device.Status = UploadMobilitySettingsStatus.MOBILITY_DISABLED;
                device.IsValid = false;
            }
            else if (device.Status.Equals(UploadMobilitySettingsStatus.MOBILITY_DISABLED))
            {
                if (this._mobilitySettings.MobilityTypeSettings[MobilityTypes.MOBILITY].All(level => level.Count == 0) && !device.Product.IsMobilityEnabled)
                {
                    device.Status = UploadMobilitySettingsStatus.OK;
                    device.IsValid = true;
                }
            }

            // validate number of fixed and mobility don't exceed device limit
            if (device.IsValid || (!device.IsValid && device.Status.Equals(UploadMobilitySettingsStatus.REACHED_MAX_REGISTERED_DEVICES)))
            {
                int mobilityCount = 0;
                this._mobilitySettings.MobilityTypeSettings.Keys.Apply(
                    type =>
                    {
                        this._mobilitySettings.MobilityTypeSettings[type].ForEach(
                            level =>
                            {
                                mobilityCount += level.Count;
                            });
                    });

                // Capacity example: 10 fixed registered plus 9 from the file gives 19, which
                // exceeds a MaxNumOfLinks of 16, so the device is blocked.
                if (device.NumOfFixedRegistered + mobilityCount > device.MaxNumOfLinks)
                {
                    device.Status = UploadMobilitySettingsStatus.REACHED_MAX_REGISTERED_DEVICES;
                    device.IsValid = false;
                }
                else if (!device.IsValid)
                {
                    if (device.Status.Equals(UploadMobilitySettingsStatus.REACHED_MAX_REGISTERED_DEVICES))
                    {
                        device.Status = UploadMobilitySettingsStatus.OK;
                        device.IsValid = true;
                    }
                }
            }

            // validate number of needed timeslots exceedn't maximum
            if (device.IsValid || (!device.IsValid && device.Status.Equals(UploadMobilitySettingsStatus.DYNAMIC_BANDWIDTH_ALLOCATION_LIMIT)))
            {
                // Downlink and uplink timeslots are each the sum of TimeSlots times Count over the
                // MOBILITY and NOMADIC levels. For example, 2 levels of 3 slots and 4 units each
                // need 24.
                int neededTimeslots = 0, neededTimeslotsUL = 0;
                this._mobilitySettings.MobilityTypeSettings[MobilityTypes.MOBILITY].ForEach(level =>
                    {
                        neededTimeslots += level.TimeSlots * level.Count;
                    });
                this._mobilitySettings.MobilityTypeSettings[MobilityTypes.NOMADIC].ForEach(level =>
                    {
                        neededTimeslots += level.TimeSlots * level.Count;
                    });

                this._mobilitySettings.MobilityTypeSettings[MobilityTypes.MOBILITY].ForEach(level =>
                    {
                        neededTimeslotsUL += level.TimeSlotsUL * level.Count;
                    });
                this._mobilitySettings.MobilityTypeSettings[MobilityTypes.NOMADIC].ForEach(level =>
                    {
                        neededTimeslotsUL += level.TimeSlotsUL * level.Count;
                    });

                // The uplink limit applies only when the device supports dynamic bandwidth
                // allocation. The downlink limit always applies.
                if (device.Support.DynamicBandwidthAllocation && neededTimeslotsUL > device.AvailableResourcesUl)
                {
                    device.Status = UploadMobilitySettingsStatus.DYNAMIC_BANDWIDTH_ALLOCATION_LIMIT;
                    device.IsValid = false;
                }

                // The else-branch resets the status to OK and valid again only when the uplink
                // also fits, because both checks share the same status value.
                if (neededTimeslots > device.AvailableResourcesDl)
                {
                    device.Status = UploadMobilitySettingsStatus.DYNAMIC_BANDWIDTH_ALLOCATION_LIMIT;
                    device.IsValid = false;
                }
                else if (!device.IsValid && !(device.Support.DynamicBandwidthAllocation && neededTimeslotsUL > device.AvailableResourcesUl))
                {
                    if (device.Status.Equals(UploadMobilitySettingsStatus.DYNAMIC_BANDWIDTH_ALLOCATION_LIMIT))
                    {
                        device.Status = UploadMobilitySettingsStatus.OK;
                        device.IsValid = true;
                    }
                }
            }
        }

        /// <summary>
        /// Bts collection changed.
        /// </summary>
        private void BtsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // A new device is checked only when its IsValid first becomes true. The watch is then
            // removed, so validation runs once per device unless the settings file is reloaded.
            if (e.Action == NotifyCollectionChangedAction.Add)
            {
                e.NewItems.Cast<IBtsUploadConfiguration>().Apply(
                    bts =>
                    {
                        BindNotifier.NotifyOn(bts, "IsValid", (v, o) =>
                        {
                            if ((bool)v)
                            {
                                BindNotifier.UnNotifyOn(bts, "IsValid");
                                this.ValidateDevice(bts);
                            }
                        });
                    });
            }
        }

        /// <summary>
        /// Executes the dispose action.
        /// </summary>
        public void Dispose()
        {
            BtsCollection.Apply(bts => bts.Dispose());

            // close the upload service
            IoC.Get<IDataAccess>().DisposeUploadService();

            // release window
            if (this._windowKey.IsKey)
            {
                IoC.Get<IWindowFactory>().CloseWindow(this._windowKey);
            }
        }

        /// <summary>
        /// See documentation in base class.
        /// </summary>
        public override void CanClose(Action<bool> callback)
        {
            // Answering No returns without calling the callback, so the close is neither confirmed
            // nor refused here. Answering Yes stops the chain after the device in progress.
            if (this.IsBusy)
            {
                if (BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                    "Upload mobility settings window currently in process." + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE,
                    DisplayName,
                    MessageBoxButton.YesNo,
                    MessageBoxImage.Question) == MessageBoxResult.No)
                {
                    return;
                }

                this.StopUploadOperation();
            }
            
            // Disposes before the base close check runs, so the devices and the upload service are
            // released whenever closing goes ahead.
            this.Dispose();

            base.CanClose(callback);
        }

        /// <summary>
        /// Gets a value indicating whether this IMultiWindowItem is on top.
        /// </summary>
        ///
        /// <value> True if this IMultiWindowItem is on top, false if not. </value>
        public bool IsOnTop
        {
            get { return _isOnTop; }
            protected set
            {
                this._isOnTop = value;
                this.NotifyOfPropertyChange(() => IsOnTop);
            }
        }

        /// <summary>
        /// Gets or sets the close item.
        /// </summary>
        ///
        /// <value> The close item. </value>
        public Action CloseItem { get; set; }

        /// <summary>
        /// Tries to close.
        /// </summary>
        void IMultiWindowItem.TryClose()
        {
            this.TryClose();
        }

        /// <summary>
        /// Brings to front.
        /// </summary>
        public void BringToFront()
        {
            // Setting IsOnTop true and then false sends a change notification that raises the
            // window without leaving it pinned on top.
            this.IsOnTop = true;
            this.IsOnTop = false;
        }
    }
}
