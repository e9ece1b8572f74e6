/*
 * Backs the main-screen view of a base station sector. It exposes menu commands whose enablement
 * comes from predicate methods over the model's accessibility, status and read-only flag mask.
 * Their actions open dialogs or windows through window managers and factories resolved from IoC.
 * Most actions first look up the current sector from the data access service and quietly stop when
 * it is null. Deactivation is two-step: a confirmation dialog, then an attribute change and a data
 * request whose result arrives in DeactivationCallback. The restriction table opens in two stages:
 * a loader window first, and the table window once the loader reports its data.
 */
using PelveTro.BTS.ViewModels;
namespace PelveTro.MainScreen.ViewModels
{
    using Caliburn.Micro;
    using LogoFX.Client.Mvvm.ViewModel.Contracts;
    using LogoFX.Core;
    using LogoFX.Client.Mvvm.ViewModel;
    using LogoFX.Infra;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using PelveTro.Dialogs.ViewModels;
    using PelveTro.Dialogs.ViewModels.ServiceCategory;
    using PelveTro.Extensions;
    using BraveRo;
    using BraveRo.Dialogs.ViewModels;
    using System.Windows;
    using System.Windows.Input;

    /// <summary>
    ///   Bts View Model.
    /// </summary>
    public class BtsViewModel : DeviceViewModel<IBtsSector>, IHaveHelpId
    {
        /// <summary>
        /// Read-only flags that block the commands which change the device. Callers OR in
        /// DisallowConfiguration, and the predicates require that none of the combined bits be set
        /// in Model.ReadOnlyModeState. For example, if the model carries only
        /// DisallowResetStatistics, the AND with this mask is nonzero, so Change Band, Bridge
        /// Table, Deactivate, Activation and Estimate Throughput are all disabled.
        /// </summary>
        private const eReadOnlyStates ALL_READ_ONLY_STATES =
                eReadOnlyStates.DisallowOperationOnPC | 
                eReadOnlyStates.DisallowTroubleshootingReport | 
                eReadOnlyStates.DisallowResetStatistics | 
                eReadOnlyStates.DisallowChangeChangeBand;

        /// <summary>
        /// The same sector passed to the base constructor, kept with its IBtsSector type for the
        /// IGMP settings, the HBS type and the bridge table window.
        /// </summary>
        private IBtsSector _bts;

        /// <summary>
        ///   Init Bts View Model.
        /// </summary>
        public BtsViewModel(IBtsSector bts)
            : base(bts)
        {
            _bts = bts;
            // Evaluated once here; the flag follows later HbsType changes only if something
            // assigns the public setter.
            IsBeCirRatioRequired = _bts.HbsType == HbsOperationType.Broadband;
        }

        public bool IsBeCirRatioRequired { get; set; }

        /// <summary>
        ///   Configure Command
        /// </summary>
        public ICommand ConfigureBtsCommand
        {
            get
            {
                // Enabled for any non-null, accessible model; unlike the configuration-changing
                // commands, it does not consult the read-only mask.
                return ActionCommand.When(() => Model != null && (Model as IDeviceBase).IsAccessible).Do(() =>
                {
                    ErrorLogger.addToLog("Open dialog", "Bts Configuration", LogLevel.Info);
                    IoC.Get<IWindowManager>().ShowDialog(new BtsConfigurationViewModel(Model));
                });
            }
        }

        /// <summary>
        ///   Change Band Command
        /// </summary>
        public ICommand ChangeBandCommand
        {
            get
            {
                return ActionCommand.When(() => IsChangeBandAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.DisallowConfiguration)).Do(() =>
                {
                    // Without a sector the command does nothing. If the sector's user data layer
                    // has not finished initializing, the user is told the system is busy instead
                    // of the dialog opening.
                    ISector sector = IoC.Get<IDataAccess>().Sector;
                    if (sector == null)
                    {
                        return;
                    }

                    if (!((IUserDataLayer)sector).IsInitialized)
                    {
                        MessageBoxViewModel.Show(GlobalResource.SystemBusyTryAgain);
                        return;
                    }

                    ErrorLogger.addToLog("Open dialog", "Change Band from Bts", LogLevel.Info);
                    IoC.Get<IWindowManager>().ShowDialog(new ChangeBandViewModel(Model));
                });
            }
        }

        /// <summary>
        ///   Bridge Table from Bts Menu Command
        /// </summary>
        public ICommand BridgeTableCommand
        {
            get
            {
                return ActionCommand.When(() => IsBridgeTableCommandAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.DisallowConfiguration)).Do(() =>
                {
                    ShowBridgeTable(Model);
                });
            }
        }

        /// <summary>
        ///   Deactivate From Bts Menu Command
        /// </summary>
        public ICommand DeactivateCommand
        {
            get
            {
                return ActionCommand.When(() => IsDeactivateAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.DisallowConfiguration)).Do(() =>
                    {
                      Deactivate(Model);
                    });
            }
        }

        /// <summary>
        ///   Restriction Command
        /// </summary>
        public ICommand RestrictionCommand
        {
            get
            {
                // Enablement checks only accessibility; whether any HSU is registered is checked
                // when the command runs, in RestrictionTableInitialization.
                return ActionCommand.When(() => Model != null && ((IDeviceBase)Model).IsAccessible).Do(() => { RestrictionTableInitialization(); });
            }
        }

        /// <summary>
        ///   Activation Command
        /// </summary>
        public ICommand ActivationCommand
        {
            get
            {
                return ActionCommand.When(() => IsActivationAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.DisallowConfiguration)).Do(() =>
                    {
                        ErrorLogger.addToLog("Open dialog", "Activation wizard", LogLevel.Info);
                        IoC.Get<IWindowManager>().ShowDialog(new ActivationWizardViewModel(Model));
                    });
            }
        }

        /// <summary>
        ///   Spectrum View Menu Command
        /// </summary>
        public ICommand SpectrumViewCommand
        {
            get
            {
                // Enablement checks only accessibility. Spectrum support is checked inside
                // SpectrumView, so an unsupported device gets a message rather than a disabled
                // menu item.
                return ActionCommand.When(IsSpectrumViewAvailable).Do(() =>
                    {
                      SpectrumView();
                    });
            }
        }

        /// <summary>
        /// Estimated Throughput in BTS Menu Command
        /// </summary>
        public ICommand EstimateThroughputCommand
        {
            get
            {
                return ActionCommand.When(() => IsEstimateThroughputAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.DisallowConfiguration)).Do(() =>
                {
                    EstimateTput();
                });
            }
        }

        /// <summary>
        /// Service Configuration Menu Command
        /// </summary>
        public ICommand ServiceCategoriesCommand
        {
            get
            {
                // Enabled whenever the model is present and accessible; the dialog type is chosen
                // at run time from the HBS type.
                return ActionCommand.When(IsServiceCategoriesAvailable).Do(
                    ShowServiceConfigurationsDialog);
            }
        }

        /// <summary>
        /// Locate Btc on Map.
        /// </summary>
        public ICommand LocateOnMapCommand
        {
            get
            {
                return ActionCommand.When(() => Model != null && ((IDeviceBase) Model).IsAccessible).Do(LocateOnMap);
            }
        }

        /// <summary>
        ///   Locate Bts On Map
        /// </summary>
        private void LocateOnMap()
        {
            var sector = IoC.Get<IDataAccess>().Sector;
            if (sector == null)
            {
                return;
            }

            var mapService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();
            // The map view is enabled before the geo update is requested. The coordinates are read
            // from Model.GeoInformation inside the callback, after the sector has updated them,
            // and the callback's result argument is not used.
            mapService.EnableMapView();
            sector.UpdateDeviceGeoInformation(Model, result => mapService.LocateOnMap(Model.GeoInformation.DeviceLatitude, Model.GeoInformation.DeviceLongitude));
        }

        /// <summary>
        ///   Visibility of IGMP.
        /// </summary>
        public bool IsIgmpVisible
        {
            get
            {
                // Visible only when the device supports IGMP and its snooping setting equals
                // Enable; support alone is not enough.
                return Model.Support.IgmpSupported && BLConsts.IGMPSnoopingMode.Enable.Equals(_bts.Igmp.SnoopingEnable);
            }
        }

        /// <summary>
        ///   Visibility of estimate throughput.
        /// </summary>
        public bool IsEstimateTputAvailable
        {
            get
            {
                // True only for devices without Gen4 support. This is separate from
                // IsEstimateThroughputAvailable, which governs the command itself.
                return !Model.Support.Gen4Supported;
            }
        }

        /// <summary>
        ///   Visibility of Bridge Table.
        /// </summary>
        public bool IsBridgeTableVisible
        {
            get
            {
                return Model.Support.BridgeTableSupported;
            }
        }

        /// <summary>
        ///   Bridge Table Availability.
        /// </summary>
        private bool IsBridgeTableCommandAvailable(eReadOnlyStates st)
        {
            // Same rule as IsActivationAvailable and IsChangeBandAvailable: the model is present
            // and accessible, and none of the flags in st are set in its read-only state.
            return Model != null && Model.IsAccessible && (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        ///   Sprctrum View.
        /// </summary>
        private bool IsSpectrumViewAvailable()
        {
            return Model != null && Model.IsAccessible;
        }

        /// <summary>
        ///   IsActivationAvailable
        /// </summary>
        private bool IsActivationAvailable(eReadOnlyStates st)
        {
            return Model != null && Model.IsAccessible && (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        ///   IsDeactivated Available
        /// </summary>
        private bool IsDeactivateAvailable(eReadOnlyStates st)
        {
            // Adds to the common rule that the sector is not already in the Deactivate state, so
            // the menu item is disabled once deactivation has taken effect.
            return Model != null && Model.Status != BLConsts.eBtsStates.Deactivate && Model.IsAccessible && (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        /// IsEstimateThroughput Available
        /// </summary>
        private bool IsEstimateThroughputAvailable(eReadOnlyStates st)
        {
            if (Model == null)
            {
                return false;
            }

            // Only InService or OutOfService qualify. Any other status, such as Deactivate or
            // Failed, disables the command before accessibility or read-only flags are looked at.
            if (Model.Status != BLConsts.eBtsStates.OutOfService && Model.Status != BLConsts.eBtsStates.InService)
            {
                return false;
            }

            if (!Model.IsAccessible)
                return false;

            return (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        /// IsServiceCategories Available
        /// </summary>
        private bool IsServiceCategoriesAvailable()
        {
            return Model != null && Model.IsAccessible;
        }

        /// <summary>
        ///   IsChangeBand Available
        /// </summary>
        private bool IsChangeBandAvailable(eReadOnlyStates st)
        {
            return Model != null && Model.IsAccessible && (Model.ReadOnlyModeState & st) == 0;
        }

        /// <summary>
        ///   Is Active Aalarm Availability.
        /// </summary>
        protected override bool IsActiveAlarmsAvailable()
        {
            if (Model == null)
            {
                return false;
            }

            // A sector in Failed status still offers active alarms even when it is not accessible.
            return Model.IsAccessible || Model.Status == BLConsts.eBtsStates.Failed ? true : false;
        }

        /// <summary>
        ///   Determine Reset from Menu Availability.
        /// </summary>
        protected override bool IsResetAvailable(eReadOnlyStates st)
        {
            if (Model == null)
            {
                return false;
            }

            // Reset needs the sector to be accessible or in Failed status, and no flag of st set.
            // For example, a Failed, inaccessible sector with no read-only flags can still be
            // reset.
            return (Model.IsAccessible || Model.Status == BLConsts.eBtsStates.Failed) && (Model.ReadOnlyModeState & st) == 0;
          }

        /// <summary>
        ///   Restriction Table Initialization.
        /// </summary>
        private void RestrictionTableInitialization()
        {            
            ISector sector = IoC.Get<IDataAccess>().Sector;
            if (sector == null)
            {
                return;
            }

            // InReset counts as registered here, unlike the check in EstimateTput. If no CPE is in
            // any of these four states, the message is shown and no window opens.
            if (!sector.Cpes.Any(cpe => cpe.LinkState == BLConsts.eCpeStates.Registered || cpe.LinkState == BLConsts.eCpeStates.StgRegistered || cpe.LinkState == BLConsts.eCpeStates.TestingRegistered || cpe.LinkState == BLConsts.eCpeStates.InReset))
            {
                MessageBoxViewModel.Show("No HSUs are registered.");
                return;
            }

            ErrorLogger.addToLog("Open dialog", "Restriction table", LogLevel.Info);            
            RestrictionTableInitializerViewModel tempWindow = new RestrictionTableInitializerViewModel(Model);
            // The loader window is shown once, after the handler is attached.
            tempWindow.DataInitialized += () =>
            {
                // IsCanceled is set true before the table window is built. If it is already true,
                // including from an earlier raise of DataInitialized, no further table window
                // opens.
                if (!tempWindow.IsCanceled)
                {
                    tempWindow.IsCanceled = true;
                    // The table is built from the loader's MasterCollection and PortConnections,
                    // so it depends on the data the loader has gathered.
                    RestrictionTableViewModel restrictionWindow = new RestrictionTableViewModel(Model, tempWindow.MasterCollection, tempWindow.PortConnections);
                    restrictionWindow.DataLoaded += () =>
                    {
                        // The loader stays open until the table reports its data loaded. It is
                        // then closed only if it is still active.
                        if (tempWindow.IsActive)
                        {
                            tempWindow.TryClose();
                        }
                    };
                  IoC.Get<IWindowManager>().ShowWindow(restrictionWindow);
                }
            };
            IoC.Get<IWindowManager>().ShowWindow(tempWindow);
        }

        /// <summary>
        ///   Estimate Tput with IUT windows view.
        /// </summary>
        private void EstimateTput()
        {
            ISector sector = IoC.Get<IDataAccess>().Sector;
            if (sector == null)
            {
                return;
            }

            // Unlike the restriction table check, CPEs in InReset do not count here. With no CPE
            // in the three listed states, a message titled with the menu name is shown and no
            // dialog opens.
            if (!sector.Cpes.Any(cpe => cpe.LinkState == BLConsts.eCpeStates.Registered || cpe.LinkState == BLConsts.eCpeStates.StgRegistered || cpe.LinkState == BLConsts.eCpeStates.TestingRegistered))
            {
                MessageBoxViewModel.Show("No registered links are available", GlobalResource.genMsg_estimatedThroughputMenu);
                return;
            }

            ErrorLogger.addToLog("Open dialog", "Estimate t-put from Bts", LogLevel.Info);
            IoC.Get<IWindowManager>().ShowDialog(new EstimateTputViewModel(Model));
        }

        /// <summary>
        ///   Show Bridge Table
        /// </summary>
        private void ShowBridgeTable(IBts device)
        {
            IoC.Get<IWindowFactory>().CreateOrShowWindow<BridgeTableViewModel>(_bts);
        }

        /// <summary>
        ///   Deactivate
        /// </summary>
        private void Deactivate(IBts device)
        {
            var answer = m_settings.IpAddress.Equals("255.255.255.255")
                       ? MessageBoxViewModel.ShowBroadcastWithSerialMessage("Are you sure you want to Deactivate the HBS?" + Environment.NewLine + "All services will be stopped.", device.Product.SerialNumber, "HBS Deactivation")
                       : MessageBoxViewModel.Show("Are you sure you want to Deactivate the HBS?" + Environment.NewLine + "All services will be stopped.", "HBS Deactivation", MessageBoxButton.YesNo, MessageBoxImage.Warning);
            if (answer == MessageBoxResult.Yes)
            {
                ErrorLogger.addToLog("Execute action", "Deactivate Bts", LogLevel.Info);
      
                // The Notop operating mode is stored on the device before SetDataRequest is issued
                // for BTS_SYSTEM. Any answer other than Yes leaves the device untouched.
                device.SetAttributeData(MibAttributes.BtsOpMode, (int)BtsOpMode.Notop, 0);
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BTS_SYSTEM, DeactivationCallback);
            }
        }

        /// <summary>
        /// Reports only failures. A null argument or an error shows the generic set-failed message,
        /// and an SNMP status other than eSNMP_OK shows the deactivation failure; success shows
        /// nothing.
        /// </summary>
        internal void DeactivationCallback(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Internal Error");
                return;
            }

            if (e.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.eSNMP_OK)
            {
                MessageBoxViewModel.Show("HBS deactivation failed.", "HBS Deactivation");
            }         
        }
      
        /// <summary>
        ///   Show Spectrum
        /// </summary>
        private void SpectrumView()
        {
            if (Model.Support.SpectrumSupported)
            {
                // The list starts with the sector's BTS from the data access service, not Model,
                // and adds only the accessible CPEs before being handed to the spectrum window
                // factory.
                var deviceList = new List<IDevice> {IoC.Get<IDataAccess>().Sector.Bts};
                deviceList.AddRange(IoC.Get<IDataAccess>().Sector.Cpes.Where(a => a.IsAccessible));

                ErrorLogger.addToLog("Open dialog", "Spectrum from Bts", LogLevel.Info);
                IoC.Get<IWindowFactory>().CreateOrShowWindow<ISpectrumMainWindow>(deviceList);
            }
            else
            {
                // Unsupported devices get the not-supported message, titled with the manager name
                // from settings.
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName);
            }
        }

        /// <summary>
        ///   Show Device Service Configuration.
        /// </summary>
        private void ShowServiceConfigurationsDialog()
        {
            // A Broadband HBS type opens ServiceCategoriesViewModel, and any other type opens the
            // residential variant; both receive this view model. The cast to IUserInterface gives
            // both branches of the conditional a common type.
            IoC.Get<IWindowManager>().ShowDialog((_bts as WmuxDALIntefaces.IBts).HbsType == HbsOperationType.Broadband ? new ServiceCategoriesViewModel(this) : (IUserInterface)new ResidentialServiceCategoriesViewModel(this));
        }

        #region IHelpId Members
        public string HelpID
        {
          // Uses the full name of the runtime type, so a derived class reports its own help id.
          get { return this.GetType().ToString(); }
        }       
        #endregion
  }
}
