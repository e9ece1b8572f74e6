/*
 * Loads the sector's HSU service categories, shows one editable view model per category and, on
 * OK, stages only the attributes that differ from the loaded values before sending one set
 * request. OnActivate fetches the categories asynchronously and wraps a clone of each one.
 * ApplyChanges then compares those view models, by index, against the loaded list kept in
 * _initialServiceCategories. Paramount sectors get CategoryViewModel with the shared
 * PageDataHelper; other sectors get ResidentialCategoryViewModel. When opened without a parent,
 * the dialog also listens for disconnection and closes itself. Its close paths run through
 * CloseDialogWindow, which unsubscribes.
 */
using static WmuxCommonCS.BLConsts;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using Telerik.Windows.Data;
using Telerik.Windows.Data.Extensions;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using BraveRo.Dialogs.ViewModels;


namespace PelveTro.Dialogs.ViewModels.ServiceCategory
{
	public class ServiceCategoriesViewModel : Screen, IHaveHelpId, IUserInterface
    {
        #region Fields

        private const string FEATURE_NAME = "Service Categories";

        private readonly IAppAdministrationService _appAdminService;
        /// <summary>
        /// The categories as last loaded from the device. It is null until a fetch succeeds, and
        /// ApplyChanges does nothing while it is null.
        /// </summary>
        private IHsuCategories _initialServiceCategories;
        /// <summary>
        /// Only tested for null: a dialog without a parent subscribes to disconnection events
        /// itself.
        /// </summary>
        private readonly object _parent;
        private bool _dhcpRelayConflictConfigurationMessage;
        private bool _filteringConflictConfigurationMessage;

        /// <summary>
        /// Handed to each Paramount category view model. It comes from the caller or is built in
        /// the constructor from the sector's current settings.
        /// </summary>
        private PageDataHelper _sharedDataHelper = null;

        #endregion

        #region Properties

        public IBtsSector Bts { get; private set; }

        public bool IsOkEnabled
        {
            get
            {
                return true;
            }
        }

        public bool DhcpRelayConflictConfigurationMessage
        {
            get
            {
                return _dhcpRelayConflictConfigurationMessage;
            }
            set
            {
                _dhcpRelayConflictConfigurationMessage = value;
                NotifyOfPropertyChange(() => DhcpRelayConflictConfigurationMessage);                
            }
        }

        public bool FilteringConflictConfigurationMessage
        {
            get 
            {
                // The warning is shown only on sectors that support PPPoE/DHCP filtering, whatever
                // the stored flag says.
                return Bts.Support.PppoeAndDhcpFilteringSupported && _filteringConflictConfigurationMessage;
            }
            set
            {
                _filteringConflictConfigurationMessage = value;
                NotifyOfPropertyChange(() => FilteringConflictConfigurationMessage);                
            }
        } 

		public ObjectViewModel Presenter { get; private set; }

        public ObservableCollection<CategoryViewModel> ServiceCategories { get; set; }

        #endregion

        #region Commands

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }

        public ICommand OkCommand
        {
            get { return ActionCommand.Do(ApplyChanges); }
        }

        #endregion

        #region Constructor

        public ServiceCategoriesViewModel(object parent = null, PageDataHelper sharedDataHelper = null)
        {
            _parent = parent;
            Bts = IoC.Get<IDataAccess>()
                        .Sector
                        .Bts;

            ServiceCategories = new ObservableCollection<CategoryViewModel>();            
            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();

            // Without a supplied helper, one is built from the live sector. The 802.1X flag is
            // true only when the authenticator is WirelessAssistIP, and the DHCP relay flag copies
            // the Ethernet relay state.
            if (sharedDataHelper == null)
            {
                sharedDataHelper = new PageDataHelper(Bts);
                sharedDataHelper.IsAuthenticator8021X = ((ISecurityBts)Bts.Security).Authenticator8021X == BLConsts.Authenticator8021X.WirelessAssistIP;
                sharedDataHelper.IsDhcpRelaySelected = ((IEthernetBts)Bts.Ethernet).DhcpRelayState;
            }

            // Both conflict flags copy the helper's values once; later changes to the helper are
            // not reflected in them.
            DhcpRelayConflictConfigurationMessage = sharedDataHelper.IsDhcpRelaySelected;
            FilteringConflictConfigurationMessage = sharedDataHelper.IsAuthenticator8021X;

            // shared data helper
            _sharedDataHelper = sharedDataHelper;
        }

        #endregion

        #region Protected Methods

        protected override void OnActivate()
        {
            DisplayName = FEATURE_NAME;

            base.OnActivate();

            // Subscribes on activation; the handler is removed only in CloseDialogWindow.
            AddEvents();

            Bts.GetDataRequest(BLConsts.eMPBLInterrupts.HsuCategories, args =>
            {
                // On a failed fetch the failure is only logged, and the category list is left
                // untouched.
                if (args == null || args.Error != null || args.Responce == null || args.Responce.DataObject == null)
                {
                    ErrorLogger.AddToLog("MPBLInterrupts.HsuCategories - Failed to retrieve data.");
                    return;
                }

                _initialServiceCategories = (IHsuCategories)args.Responce.DataObject;

                // The list is cleared before refilling, so a repeated fetch does not append
                // duplicates.
                ServiceCategories.Clear();
                _initialServiceCategories.ServiceCategories
                    .ForEach(a => ServiceCategories.Add(Bts.HbsType == HbsOperationType.Paramount ? new CategoryViewModel(a.Clone(), _sharedDataHelper) : (CategoryViewModel)new ResidentialCategoryViewModel(a.Clone())));
            }, 0);
        }
        #endregion

        #region Private Methods

        private void AppAdminServiceOnDisconnectionDetected()
        {
            MessageBoxViewModel.Show(string.Format("{0}\n{1}", GlobalResource.genMsg_WmuxDeviceUnreachable, GlobalResource.DialogWillBeClosed), DisplayName, MessageBoxButton.OK);

            Dispatch.OnUiThread(CloseDialogWindow);
        }


        private void AddEvents()
        {
            if (_parent == null)
            {
                _appAdminService.OnDisconnectionDetected += AppAdminServiceOnDisconnectionDetected;
            }
        }

		private void RemoveEvents()
		{
            _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
        }

        private void ApplyChanges()
        {
            // The dialog stays open and nothing is sent when no data has been loaded or when any
            // category reports an invalid configuration.
            if (_initialServiceCategories == null || !ServiceCategories.All(a => a.IsConfigurationValid))
            {
                return;
            }

            var relevant = false;

            // Index j pairs each loaded category with the view model built from it, since both
            // lists were filled in the same order by the ForEach in OnActivate.
            for (var j = 0; j < _initialServiceCategories.ServiceCategories.Count; j++)
            {
                var initialCategory = _initialServiceCategories.ServiceCategories[j];
                var category = ServiceCategories[j].Model;
                var categoryId = category.CategoryId;

                if (initialCategory.CategoryName != ServiceCategories[j].ServiceCategoryName)
                {
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryName, ServiceCategories[j].ServiceCategoryName, categoryId);
                    relevant = true;
                }

                // Without Gen4 support, the UL/DL resources are always compared. With it, they and
                // the delay sensitivity are written only when the resource type is PacketSwitch,
                // while a resource type change is written either way.
                bool updatePsDetails = true;

	            if (Bts.Support.Gen4Supported)
	            {
                    updatePsDetails = category.HsuResourceType == HsuResourceTypes.PacketSwitch;
                    if (initialCategory.HsuResourceType != category.HsuResourceType)
                    {
                        Bts.SetAttributeData(MibAttributes.ServiceCategoryResourceType, (int)category.HsuResourceType, categoryId);
                        relevant = true;
                    }

                    if (updatePsDetails && (initialCategory.DelaySensitivity != category.DelaySensitivity))
                    {
                        Bts.SetAttributeData(MibAttributes.ServiceCategoryDelaySensitivity, (int)category.DelaySensitivity, categoryId);
                        relevant = true;
                    }
	            }

				if (updatePsDetails && (initialCategory.CategoryUlResources != category.CategoryUlResources))
                {
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryULResources, category.CategoryUlResources, categoryId);
                    relevant = true;
                }

                if (updatePsDetails && (initialCategory.CategoryDlResources != category.CategoryDlResources))
                {
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryDLResources, category.CategoryDlResources, categoryId);
                    relevant = true;
                }

                if (initialCategory.CategoryUlMir != category.CategoryUlMir)
                {
                    // A MIR equal to MinConfigurationMir is sent multiplied by 1000, and any other
                    // value is sent unchanged. The result is cast to int for the attribute.
                    var ulMir = (category.CategoryUlMir == CategoryViewModel.MinConfigurationMir) ? category.CategoryUlMir * 1000 : category.CategoryUlMir;
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryULMir, (int)ulMir, categoryId);
                    relevant = true;
                }

                if (initialCategory.CategoryDlMir != category.CategoryDlMir)
                {
                    var dlMir = (category.CategoryDlMir == CategoryViewModel.MinConfigurationMir) ? category.CategoryDlMir * 1000 : category.CategoryDlMir;
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryDLMir, (int)dlMir, categoryId);
                    relevant = true;
                }

                // Where filtering is supported, a dirty filtering view model writes its own
                // settings for this category through SetData.
                if (Bts.Support.PppoeAndDhcpFilteringSupported && ServiceCategories[j].PppoeDhcpFilteringViewModel.IsDirty == true)
                {
                    ServiceCategories[j].PppoeDhcpFilteringViewModel.SetData(categoryId);
                    relevant = true;
                }
            }

            // When nothing differs, the dialog closes without sending any request.
            if (!relevant)
            {
                CloseDialogWindow();
                return;
            }

            // One request carries all the staged attributes. On an error a message is shown and
            // the dialog stays open, so the user can retry or cancel.
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.HsuCategoriesSet, ev =>
            {
                if (ev == null || ev.Error != null)
                {
                    MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Internal Error", MessageBoxButton.OK);
                    return;
                }
                
                CloseDialogWindow();
            });
        }

        private void Cancel()
        {
            CloseDialogWindow();
        }

        private void CloseDialogWindow()
        {
            // The disconnection handler is removed before closing, so a later disconnection does
            // not try to close this dialog again.
            RemoveEvents();
            TryClose();
        }

        public string HelpID
        {
            // The help id is the runtime type's full name, so each subclass gets its own id.
            get { return GetType().ToString(); }
        }

        #endregion
    }
}
