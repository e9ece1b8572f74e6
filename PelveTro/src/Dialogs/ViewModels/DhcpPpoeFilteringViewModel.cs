/*
 * Backs the PPPoE/DHCP filtering choice for either one remote unit, one service category, or
 * neither. The constructor picks the shown mode from whichever source is given and fills DhcpModes
 * with the labels the view may offer, trimmed by the 802.1X and DHCP relay flags in the shared
 * page helper. SetData writes MIB attributes only when the mode differs from the snapshot taken at
 * load, then mirrors the result into the cached unit or category. The caller then calls
 * UpdateInitialValues so IsDirty drops to false. ApplyForAllHsus is a separate path that pushes
 * the current mode to every unit in the sector after user confirmation.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// ViewModel for PPPoE/DHCP filtering settings.
    /// </summary>
    public class DhcpPpoeFilteringViewModel : ObjectViewModel<IBts>
    {
        /// <summary>
        /// Current mode; the mode read at load or last accepted through UpdateInitialValues; and
        /// the unit or category the dialog edits. At most one of the last two is set.
        /// </summary>
        BLConsts.DhcpPpoeFiltering _filteringMode;
        BLConsts.DhcpPpoeFiltering _filteringModeInitial;
        IServiceCategory _category;
        ICpeRemote _cpe;

        /// <summary>
        /// Display labels produced by DhcpFilterModeConverter, in the order the constructor adds
        /// them.
        /// </summary>
        public List<String> DhcpModes { get; set; }

        public BLConsts.DhcpPpoeFiltering FilteringMode
        {
            get
            {
                return _filteringMode;
            }
            set
            {
                _filteringMode = value;
                // Keeps FilteringModeSelected in step: false only for NotConfigured, true for
                // every other mode.
                if (_filteringMode == BLConsts.DhcpPpoeFiltering.NotConfigured)
                {
                    FilteringModeSelected = false;
                }
                else
                {
                    FilteringModeSelected = true;
                }
                NotifyOfPropertyChange(() => FilteringMode);
            }
        }

        bool _dhcpRelayConflictConfigurationMessage;
        public bool DhcpRelayConflictConfigurationMessage
        {
            get
            {
                return _dhcpRelayConflictConfigurationMessage;
            }
            private set
            {
                _dhcpRelayConflictConfigurationMessage = value;
                NotifyOfPropertyChange(() => DhcpRelayConflictConfigurationMessage);
            }
        }
        bool _filteringModeSelected;
        PageDataHelper _sharedDataHelper;

        public bool FilteringModeSelected
        {
            get
            {
                return _filteringModeSelected;
            }
            private set
            {
                _filteringModeSelected = value;
                NotifyOfPropertyChange(() => FilteringModeSelected);
            }
        }

        /// <summary>
        /// True whenever the mode differs from the snapshot, including a change made back and forth
        /// before any write.
        /// </summary>
        public bool IsDirty { get { return _filteringMode != _filteringModeInitial; } }

        /// <summary>
        /// Raw values written to the filter attributes in SetData; value 1 serves both as PPPoE
        /// disabled and DHCP disabled.
        /// </summary>
        private const int PPOE_FILTERING_ENABLED = 2;
        private const int PPOE_FILTERING_DISABLED = 1;
        private const int DHCP_FILTERING_DISABLED = 1;

        public DhcpPpoeFilteringViewModel(IBts hbs, ICpeRemote cpe, IServiceCategory srvCategory, PageDataHelper sharedDataHelper)
                :base(hbs)
        {

            DhcpFilterModeConverter conv = new DhcpFilterModeConverter();
            DhcpModes = new List<string>();

            // With neither a unit nor a category this is the only branch that offers a
            // NotConfigured label, and it is added first.
            if (cpe == null && srvCategory == null)
            {
                FilteringMode = BLConsts.DhcpPpoeFiltering.NotConfigured;
                _filteringModeInitial = _filteringMode;
                DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.NotConfigured, null, null, null).ToString());
                FilteringModeSelected = false;
            }
            else if (srvCategory != null)
            {
                // A category stored as DhcpOnly while its PPPoE filter is anything but AllowAll is
                // shown as AllowAll. For example DhcpOnly with PPPoE BlockAll appears as AllowAll.
                if (srvCategory.DhcpFiltering == BLConsts.DhcpPpoeFiltering.DhcpOnly && srvCategory.PppoeFiltering != BLConsts.PpoeFiltering.AllowAll)
                {
                    FilteringMode = BLConsts.DhcpPpoeFiltering.AllowAll;
                }
                else
                {
                    FilteringMode = srvCategory.DhcpFiltering;
                }
                _filteringModeInitial = _filteringMode;
                _category = srvCategory;
            }
            else
            {
                // Same mapping as the category branch, read from the unit's Ethernet settings,
                // which must cast to IEthernetCpe.
                _cpe = cpe;
                if (((IEthernetCpe)cpe.Ethernet).DhcpFiltering == BLConsts.DhcpPpoeFiltering.DhcpOnly && ((IEthernetCpe)cpe.Ethernet).PppoeFiltering != BLConsts.PpoeFiltering.AllowAll)
                {
                    FilteringMode = BLConsts.DhcpPpoeFiltering.AllowAll;
                }
                else
                {
                    FilteringMode = ((IEthernetCpe)cpe.Ethernet).DhcpFiltering;
                }
                _filteringModeInitial = _filteringMode;
            }

            // AllowAll is offered in every case; the remaining modes only when the page is not an
            // 802.1X authenticator.
            DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.AllowAll, null, null, null).ToString());
            if (sharedDataHelper.IsAuthenticator8021X == false)
            {
                DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.DhcpOnly, null, null, null).ToString());
                DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.PppoeOnly, null, null, null).ToString());
                DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.PppoeGrePreConfigOnly, null, null, null).ToString());
                DhcpModes.Add(conv.Convert(BLConsts.DhcpPpoeFiltering.PppoeGreTauOnly, null, null, null).ToString());

                // With DHCP relay selected the conflict message is raised. When there is no unit
                // or category, the two GRE labels are removed by string equality, leaving
                // NotConfigured, AllowAll, DhcpOnly and PppoeOnly.
                if (sharedDataHelper.IsDhcpRelaySelected == true)
                {
                    DhcpRelayConflictConfigurationMessage = true;
                    if (cpe == null && srvCategory == null)
                    {
                        DhcpModes.Remove(conv.Convert(BLConsts.DhcpPpoeFiltering.PppoeGrePreConfigOnly, null, null, null).ToString());
                        DhcpModes.Remove(conv.Convert(BLConsts.DhcpPpoeFiltering.PppoeGreTauOnly, null, null, null).ToString());
                    }
                }
            }

            // Stored last, after the constructor has already dereferenced it, so a null helper
            // throws here rather than later in SetData.
            _sharedDataHelper = sharedDataHelper;
        }

        /// <summary>
        /// Initializes ViewModel FilteringMode properyty by Cpe value in cases, where the 
        /// Cpe object was not defined at the time of the constructor run, but it is defined
        /// by now.
        /// </summary>
        /// <param name="cpe"></param>
        public void InitValues(ICpeRemote cpe)
        {
            // Writes through the property, so change notification is raised and
            // FilteringModeSelected is updated; the initial value follows the unit.
            IEthernetCpe cpeEthernet = (IEthernetCpe)cpe.Ethernet;
            if (cpeEthernet.DhcpFiltering == BLConsts.DhcpPpoeFiltering.DhcpOnly && cpeEthernet.PppoeFiltering != BLConsts.PpoeFiltering.AllowAll)
            {
                FilteringMode = BLConsts.DhcpPpoeFiltering.AllowAll;
            }
            else
            {
                FilteringMode = cpeEthernet.DhcpFiltering;
            }
            // _cpe is not assigned here, so SetData's per-unit branch still depends on the unit
            // passed to the constructor.
            _filteringModeInitial = _filteringMode;
        }

        /// <summary>
        /// Sets the PPPoE/DHCP Filtering configuration on the HBS.
        /// </summary>
        /// <param name="cpeId"></param>
        public void SetData(int cpeId)
        {
            if (_cpe != null)
            {
                List<int> cpeIds;
                // Units that are neither fixed nor residential get the write for every unit ID in
                // the sector sharing their mobility type and level. Other units get it only for
                // their own ID.
                if (!GlobalMethods.IsFixedHsu(_cpe.MobilityType) && !GlobalMethods.IsResidentialHsu(_cpe.MobilityType))
                {
                    cpeIds = IoC.Get<IDataAccess>().Sector.GetMobilityCpeIds(_cpe.MobilityType, _cpe.MobilityLevel);
                }
                else
                {
                    cpeIds = new List<int>(1);
                    cpeIds.Add(_cpe.CpeId);
                }
                
                // Nothing is written when the mode is unchanged; after writing, the cached
                // Ethernet filters are set to the new mode, with PPPoE AllowAll only for DhcpOnly.
                if (_filteringMode != _filteringModeInitial)
                {
                    if (_filteringMode == BLConsts.DhcpPpoeFiltering.DhcpOnly)
                    {
                        Model.SetAttributeData(MibAttributes.ProtocolFilterDhcp, DHCP_FILTERING_DISABLED, cpeIds);
                        Model.SetAttributeData(MibAttributes.ProtocolFilterPppoe, PPOE_FILTERING_ENABLED, cpeIds);
                    }
                    else
                    {
                        // The three PPPoE modes write the enum's integer value into the DHCP
                        // attribute, so the enum numbering must match the attribute's values.
                        if (_filteringMode == BLConsts.DhcpPpoeFiltering.PppoeOnly ||
                            _filteringMode == BLConsts.DhcpPpoeFiltering.PppoeGrePreConfigOnly ||
                            _filteringMode == BLConsts.DhcpPpoeFiltering.PppoeGreTauOnly)
                        {
                            Model.SetAttributeData(MibAttributes.ProtocolFilterPppoe, PPOE_FILTERING_DISABLED, cpeIds);
                            Model.SetAttributeData(MibAttributes.ProtocolFilterDhcp, (int)_filteringMode, cpeIds);
                        }
                        else
                        {
                            // Reached for AllowAll and NotConfigured: both attributes get 1.
                            Model.SetAttributeData(MibAttributes.ProtocolFilterDhcp, PPOE_FILTERING_DISABLED, cpeIds);
                            Model.SetAttributeData(MibAttributes.ProtocolFilterPppoe, PPOE_FILTERING_DISABLED, cpeIds);
                        }
                    }
                    ((IEthernetCpe)_cpe.Ethernet).DhcpFiltering = _filteringMode;
                    ((IEthernetCpe)_cpe.Ethernet).PppoeFiltering = _filteringMode == BLConsts.DhcpPpoeFiltering.DhcpOnly ?
                        BLConsts.PpoeFiltering.AllowAll : BLConsts.PpoeFiltering.BlockAll;
                }
            }

            // Category branch: the cpeId argument is passed as the attribute index. Afterwards the
            // cached category at CategoryId - 1 is updated, so category IDs are 1-based.
            if (_category != null)
            {
                if (_filteringMode != _filteringModeInitial)
                {
                    if (_filteringMode == BLConsts.DhcpPpoeFiltering.DhcpOnly)
                    {
                        Model.SetAttributeData(MibAttributes.ServiceCategoryDhcpFilter, DHCP_FILTERING_DISABLED, cpeId);
                        Model.SetAttributeData(MibAttributes.ServiceCategoryPppoeFilter, PPOE_FILTERING_ENABLED, cpeId);
                    }
                    else
                    {
                        if (_filteringMode == BLConsts.DhcpPpoeFiltering.PppoeOnly ||
                            _filteringMode == BLConsts.DhcpPpoeFiltering.PppoeGrePreConfigOnly ||
                            _filteringMode == BLConsts.DhcpPpoeFiltering.PppoeGreTauOnly)
                        {
                            Model.SetAttributeData(MibAttributes.ServiceCategoryPppoeFilter, PPOE_FILTERING_DISABLED, cpeId);
                            Model.SetAttributeData(MibAttributes.ServiceCategoryDhcpFilter, (int)_filteringMode, cpeId);
                        }
                        else
                        {
                            Model.SetAttributeData(MibAttributes.ServiceCategoryDhcpFilter, PPOE_FILTERING_DISABLED, cpeId);
                            Model.SetAttributeData(MibAttributes.ServiceCategoryPppoeFilter, PPOE_FILTERING_DISABLED, cpeId);
                        }
                    }
                    ((IBtsSector)Model).HsuCategories.ServiceCategories[_category.CategoryId - 1].DhcpFiltering = _filteringMode;
                    ((IBtsSector)Model).HsuCategories.ServiceCategories[_category.CategoryId - 1].PppoeFiltering = _filteringMode == BLConsts.DhcpPpoeFiltering.DhcpOnly ?
                        BLConsts.PpoeFiltering.AllowAll : BLConsts.PpoeFiltering.BlockAll;
                    // && binds tighter than ||, so a category counts as unfiltered when it is
                    // AllowAll, or DhcpOnly with PPPoE BlockAll. The flag is true if any category
                    // falls outside those two cases, e.g. one PppoeOnly category.
                    _sharedDataHelper.IsServiceCategoryFilteringConfigured = ! ((IBtsSector)Model).HsuCategories.ServiceCategories.All(a => a.DhcpFiltering == BLConsts.DhcpPpoeFiltering.AllowAll
                        || a.DhcpFiltering == BLConsts.DhcpPpoeFiltering.DhcpOnly && a.PppoeFiltering == BLConsts.PpoeFiltering.BlockAll  );
                }
            }
        }

        /// <summary>
        /// Applies the current mode, not the stored one, to the whole sector; it does not change
        /// the snapshot, so IsDirty is unaffected.
        /// </summary>
        public void ApplyForAllHsus()
        {
            var sector = IoC.Get<IDataAccess>().Sector;

            // Returns silently when no sector is loaded, before any prompt.
            if (sector == null)
            {
                return;
            }

            // Inform user: configuration will be applied for all the HSUs
            if (MessageBoxViewModel.Show("The configuration will be applied for all the HSUs", "PPPoE/DHCP Filtering",
                MessageBoxButton.OKCancel, MessageBoxImage.None) != MessageBoxResult.OK)
            {
                return;
            }

            // Get HSUs list
            var hsus = sector.Cpes;

            // An empty sector is reported and nothing is sent.
            if (hsus.Count == 0)
            {
                MessageBoxViewModel.Show("No HSU devices found to apply the feature", "PPPoE/DHCP Filtering",
                    MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            // warn user about unsupported
            if (_filteringMode != BLConsts.DhcpPpoeFiltering.AllowAll)
            {
                if (hsus.Any(cpe => !(cpe as IDevice).Support.PppoeAndDhcpFilteringSupported)  &&
                    MessageBoxViewModel.Show("Not all HSUs support PPPoE/DHCP Filtering", "PPPoE/DHCP Filtering",
                        MessageBoxButton.OKCancel, MessageBoxImage.None) != MessageBoxResult.OK)
                {
                    return;
                }
            }

            // Configure all HSUs
            try
            {
                // The second argument is passed as null.
                sector.SetFilteringForAllHsus(_filteringMode, null);

                //If all Hsus are configured with new values, UI values should be updated
                for (int i = 0; i < sector.Cpes.Count; i++)
                {
                    // Only units that are accessible and support the feature have their cached
                    // filters updated, matching the units the sector call can configure.
                    if (hsus[i].IsAccessible && (hsus[i] as IDevice).Support.PppoeAndDhcpFilteringSupported)
                    {
                        ((IEthernetCpe)hsus[i].Ethernet).DhcpFiltering = _filteringMode;
                        ((IEthernetCpe)hsus[i].Ethernet).PppoeFiltering = _filteringMode == BLConsts.DhcpPpoeFiltering.DhcpOnly ?
                            BLConsts.PpoeFiltering.AllowAll : BLConsts.PpoeFiltering.BlockAll;
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and reported to the user; local state may be partly
                // updated.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                MessageBoxViewModel.Show("Failed to apply the configuration for all the HSUs", "PPPoE/DHCP Filtering",
                    MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        /// <summary>
        /// Call after a successful SetData so IsDirty turns false and the same change is not
        /// written again.
        /// </summary>
        public void UpdateInitialValues()
        {
            _filteringModeInitial = _filteringMode;
        }
    }
}
