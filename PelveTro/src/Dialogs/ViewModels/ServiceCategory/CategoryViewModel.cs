/*
 * Wraps a service category for editing. The constructor captures the category's initial uplink and
 * downlink MIR and turns each MIR on when its initial value is above zero. It also sets the MIR
 * ceiling from the BTS's 250 support and builds the DHCP/PPPoE filtering view model from a shared
 * or freshly built page data helper. Toggling a MIR switch moves its allowed minimum between 0.5
 * and 0 and writes the model's MIR directly. Name validation is exposed through IDataErrorInfo but
 * stays silent until ValidationEnabled is set, which IsConfigurationValid does on the first failed
 * check.
 */
namespace PelveTro.Dialogs.ViewModels.ServiceCategory
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq.Expressions;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using LogoFX.ViewModels;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;
    

    public class CategoryViewModel : ObjectViewModel<IServiceCategory>, IDataErrorInfo
    {
        #region Fields

        /// <summary>
        /// Exposes the 0.5 configuring minimum; the presentation minimum of 0 applies only while a
        /// MIR is disabled.
        /// </summary>
        public static double MinConfigurationMir
        {
            get { return MIN_CONFIGURATING_MIR; }
        }

        private const double MIN_CONFIGURATING_MIR = 0.5;

        private const double MIN_PRESENTATION_MIR = 0.0;

        private bool _isUpMirEnabled;

        private bool _isDownMirEnabled;

        /// <summary>
        /// Captured before the MIR switches are set, because their setters overwrite the model's
        /// MIR values.
        /// </summary>
        private double _initialUpMir;

        private double _initialDownMir;

        private string _serviceCategoryName;

        private double _minAllowedUpMir;

        private double _minAllowedDownMir;

        private bool _no8021XConflict;

        private DhcpPpoeFilteringViewModel _pppoeDhcpfilteringViewModel;

        #endregion Fields

        #region Properties

        public double MinAllowedUpMir
        {
            get { return _minAllowedUpMir; }
            set
            {
                _minAllowedUpMir = value;
                NotifyOfPropertyChange(() => MinAllowedUpMir);
            }
        }

        public double MaxAllowedDownMir { get; set; }

        public double MaxAllowedUpMir { get; set; }

        public double MinAllowedDownMir
        {
            get { return _minAllowedDownMir; }
            set
            {
                _minAllowedDownMir = value;
                NotifyOfPropertyChange(() => MinAllowedDownMir);
            }
        }

        public List<string> DelaySensitivities { get; private set; }

        public List<string> ResourceTypes { get; private set; }

        /// <summary>
        /// A fixed ceiling of 1000 for resource values.
        /// </summary>
        public int MaxResourceValue
        {
            get { return 1000; }
        }

        /// <summary>
        /// Enabling writes the larger of the initial MIR and 0.5 to the model, so an initial 0.2
        /// becomes 0.5 and an initial 3 stays 3; disabling writes 0 and drops the minimum to 0.
        /// Re-enabling restores the captured initial value, not the last edited one.
        /// </summary>
        public bool IsUpMirEnabled
        {
            get { return _isUpMirEnabled; }
            set
            {
                _isUpMirEnabled = value;
                NotifyOfPropertyChange(() => IsUpMirEnabled);
                MinAllowedUpMir = value ? MIN_CONFIGURATING_MIR : MIN_PRESENTATION_MIR;
                Model.CategoryUlMir = value ? Math.Max(_initialUpMir, MIN_CONFIGURATING_MIR) : 0;
            }
        }

        public bool IsDownMirEnabled
        {
            get { return _isDownMirEnabled; }
            set
            {
                _isDownMirEnabled = value;
                NotifyOfPropertyChange(() => IsDownMirEnabled);
                MinAllowedDownMir = value ? MIN_CONFIGURATING_MIR : MIN_PRESENTATION_MIR;
                Model.CategoryDlMir = value ? Math.Max(_initialDownMir, MIN_CONFIGURATING_MIR) : 0;
            }
        }

        public string ServiceCategoryName
        {
            get { return _serviceCategoryName; }
            set
            {
                _serviceCategoryName = value;
                NotifyOfPropertyChange(() => ServiceCategoryName);
            }
        }

        public bool ValidationEnabled { get; set; }

        /// <summary>
        /// Reading this property has side effects. A failed name check turns validation on and
        /// raises a change for ServiceCategoryName, so bound views query the indexer again and show
        /// the error.
        /// </summary>
        public bool IsConfigurationValid
        {
            get
            {
                string errMsg;
                bool valid = IsCategoryNameValid(out errMsg);
                if (!valid)
                {
                    ValidationEnabled = true;
                    NotifyOfPropertyChange(() => ServiceCategoryName);
                }

                return valid;
            }
        }

        public bool No8021XConflict
        {
            get { return _no8021XConflict; }
            set
            {
                _no8021XConflict = value;
                NotifyOfPropertyChange(() => No8021XConflict);
            }
        }

        public IBtsSector Bts { get; private set; }

        /// <summary>
        /// Raises a change only when a different instance is assigned.
        /// </summary>
        public DhcpPpoeFilteringViewModel PppoeDhcpFilteringViewModel
        {
            get { return _pppoeDhcpfilteringViewModel; }
            set
            {
                if (_pppoeDhcpfilteringViewModel == value)
                {
                    return;
                }
                _pppoeDhcpfilteringViewModel = value;
                NotifyOfPropertyChange(() => PppoeDhcpFilteringViewModel);
            }
        }

        public System.Windows.Input.ICommand ConfigureCommand
        {
            get
            {
                return ActionCommand.Do(ShowQosConfigurationDialog);
            }
        }

        #endregion Properties

        #region Public

        /// <summary>
        /// Order matters here. The initial MIRs are read before IsUpMirEnabled and IsDownMirEnabled
        /// run, because those setters rewrite Model.CategoryUlMir and CategoryDlMir. Both ceilings
        /// are 250 when the BTS supports it and 100 otherwise.
        /// </summary>
        public CategoryViewModel(IServiceCategory category, PageDataHelper sharedDataHelper = null)
            : base(category)
        {
            _initialUpMir = category.CategoryUlMir;
            _initialDownMir = category.CategoryDlMir;
            ServiceCategoryName = category.CategoryName;
            Bts = IoC.Get<IDataAccess>().Sector.Bts;
            IsUpMirEnabled = _initialUpMir > 0;
            IsDownMirEnabled = _initialDownMir > 0;
            MaxAllowedDownMir = Bts.Support.Mir250Supported ? 250.0 : 100.0;
            MaxAllowedUpMir = Bts.Support.Mir250Supported ? 250.0 : 100.0;
            DelaySensitivities = new List<string> { "Sensitive", "Insensitive" };
            ResourceTypes = new List<string>
                {
                    GlobalResource.Gen4AssuredAllocation,
                    GlobalResource.Gen4BestEffort
                };

            // Without a shared helper, one is built from the BTS with the 802.1X
            // external-authenticator flag and the DHCP relay state, so No8021XConflict and the
            // filtering view model see the same values.
            if (sharedDataHelper == null)
            {
                sharedDataHelper = new PageDataHelper(Bts);
                sharedDataHelper.IsAuthenticator8021X = ((ISecurityBts)Bts.Security).Authenticator8021X == BLConsts.Authenticator8021X.External;
                sharedDataHelper.IsDhcpRelaySelected = ((IEthernetBts)Bts.Ethernet).DhcpRelayState;
            }

            No8021XConflict = !sharedDataHelper.IsAuthenticator8021X;
            PppoeDhcpFilteringViewModel = new DhcpPpoeFilteringViewModel(Bts, null, category, sharedDataHelper);
        }

        /// <summary>
        /// Shows the QoS queues dialog modally for the model, then reloads the BTS from the data
        /// layer; no change notification is raised for Bts.
        /// </summary>
        private void ShowQosConfigurationDialog()
        {
            var dlg = new CpeQosQueuesSrvCategoriesViewModel(Model);
            IoC.Get<IWindowManager>().ShowDialog(dlg);

            Bts = IoC.Get<IDataAccess>().Sector.Bts;
        }
        #endregion

        #region Private
        /// <summary>
        /// Runs three checks in order and stops at the first failure, leaving its message in
        /// errMsg. The Unicode check applies only when the name differs from the model's stored
        /// name and Unicode is disabled in runtime settings, so an unchanged name is never rejected
        /// by it.
        /// </summary>
        private bool IsCategoryNameValid(out string errMsg)
        {
            errMsg = string.Empty;
            if (!UiHelper.TxtBoxValidation(ServiceCategoryName, out errMsg))
            {
                return false;
            }

            if (!UiHelper.TxtBoxRestrictedSymbolsValidation(ServiceCategoryName, ref errMsg))
            {
                return false;
            }


            if (!ServiceCategoryName.Equals(Model.CategoryName) && 
                !IoC.Get<IRuntimeSettings>().IsUnicodeEnabled && 
                !UiHelper.UnicodeCharsValidation(ServiceCategoryName, ref errMsg))
            {
                return false;
            }

            return true;
        }
        #endregion Private

        #region IDataErrorInfo

        /// <summary>
        /// Always empty; only per-property errors are reported.
        /// </summary>
        public string Error
        {
            get
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns no error until ValidationEnabled is set, and only the ServiceCategoryName column
        /// is ever checked.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }

                string errMsg = string.Empty;
                if (columnName == "ServiceCategoryName")
                {
                    IsCategoryNameValid(out errMsg);
                }

                return errMsg;
            }
        }

        #endregion
    }
}
