/*
 * Holds the sector id entry for a device in one of three layouts (Classic, Hbs or Mobile) and
 * reports validation errors to the view through IDataErrorInfo. Mode chooses which layout is
 * visible and how FullSectorId is assembled from, and split into, the per-layout fields. Setting
 * FullSectorId records a baseline that IsDirty compares against, and UpdateInitialValues moves
 * that baseline to the current value. The indexer, HaveError and ValidationEnabled all rely on
 * ErrorValidation, which applies helper rules from UiHelper whose strictness flag depends on
 * IsDirty and the Unicode setting.
 */
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels.Pages
{
    /// <summary>
    /// Represents class for Sector ID UI implementation
    /// </summary>
    public class SectorIdViewModel : ObjectViewModel, IDataErrorInfo
    {
        /// <summary>
        /// Minimum length passed to the helper when validating a classic sector id.
        /// </summary>
        protected const int MIN_SSID_LENGTH = 8;
        /// <summary>
        /// Network id length: it is both the split point of a full id in Hbs mode and the minimum
        /// length for the network and Hbs sector parts.
        /// </summary>
        protected const int MIN_NETID_LENGTH = 4;

        private string _hbsNetworkId;
        private string _hbsSectorId;
        private string _classicSectorId;
        private string _mobileNetworkId;

        /// <summary>
        /// Baseline for IsDirty; it stays null until FullSectorId is set or UpdateInitialValues
        /// runs.
        /// </summary>
        private string _initialSectorId;

        private bool _isClassicViewVisibl;
        private bool _isHbsViewVisible;
        private bool _isMobileViewVisible;

        private bool _validationEnabled;
        private SectorIdModes _mode;
        /// <summary>
        /// Write-only through IsSmallControl; it selects FirstColumnWidth.
        /// </summary>
        private bool _isSmallControl;

        /// <summary>
        /// Represents sector id UI mode
        /// </summary>
        public SectorIdModes Mode
        {
            get { return _mode; }
            set
            {
                // Exactly one of the three visibility flags becomes true, and each flag raises its
                // own change notification; Mode itself raises none.
                _mode = value;
                IsClassicViewVisible = _mode == SectorIdModes.Classic;
                IsHbsViewVisible = _mode == SectorIdModes.Hbs;
                IsMobileViewVisible = _mode == SectorIdModes.Mobile;
            }
        }

        /// <summary>
        /// Classic sector id is visible
        /// </summary>
        public bool IsClassicViewVisible
        {
            get
            {
                return _isClassicViewVisibl;
            }
            set
            {
                _isClassicViewVisibl = value;
                NotifyOfPropertyChange(() => IsClassicViewVisible);
            }
        }

        /// <summary>
        /// HBS sector id is visible
        /// </summary>
        public bool IsHbsViewVisible
        {
            get
            {
                return _isHbsViewVisible;
            }
            set
            {
                _isHbsViewVisible = value;
                NotifyOfPropertyChange(() => IsHbsViewVisible);
            }
        }

        /// <summary>
        /// Mobile sector id is visible
        /// </summary>
        public bool IsMobileViewVisible
        {
            get
            {
                return _isMobileViewVisible;
            }
            set
            {
                _isMobileViewVisible = value;
                NotifyOfPropertyChange(() => IsMobileViewVisible);
            }
        }

        /// <summary>
        /// HBS network id
        /// </summary>
        public string HbsNetworkId
        {
            get
            {
                return _hbsNetworkId;
            }
            set
            {
                _hbsNetworkId = value;
                NotifyOfPropertyChange(() => HbsNetworkId);
            }
        }

        /// <summary>
        /// HBS sector id
        /// </summary>
        public string HbsSectorId
        {
            get
            {
                return _hbsSectorId;
            }
            set
            {
                _hbsSectorId = value;
                NotifyOfPropertyChange(() => HbsSectorId);
            }
        }

        /// <summary>
        /// Classic sector id
        /// </summary>
        public string ClassicSectorId
        {
            get
            {
                return _classicSectorId;
            }
            set
            {
                _classicSectorId = value;
                NotifyOfPropertyChange(() => ClassicSectorId);
            }
        }

        /// <summary>
        /// Mobile network id
        /// </summary>
        public string MobileNetworkId
        {
            get
            {
                return _mobileNetworkId;
            }
            set
            {
                _mobileNetworkId = value;
                NotifyOfPropertyChange(() => MobileNetworkId);
            }
        }

        /// <summary>
        /// Full sector id
        /// </summary>
        public string FullSectorId
        {
            get
            {
                // Reading assembles the id for the current layout; for example, Hbs with network
                // "ABCD" and sector "1234" gives "ABCD1234".
                switch (Mode)
                {
                    case SectorIdModes.Classic:
                        return ClassicSectorId;
                    case SectorIdModes.Hbs:
                        return HbsNetworkId + HbsSectorId;
                    case SectorIdModes.Mobile:
                        return MobileNetworkId;
                    default:
                        // A mode outside the three handled ones is logged as an error and yields
                        // an empty id.
                        string method = "SectorIdViewModel::FullSectorId";
                        ErrorLogger.addToLog(string.Format("ERROR {0} - Unknown Sector Id Mode ({1}).", method, Mode), string.Empty, LogLevel.Error);
                        return string.Empty;
                }
            }
            set
            {
                // Null or empty clears the baseline and every layout field, and this branch raises
                // no SecIdChangeEnabled notification.
                if (string.IsNullOrEmpty(value))
                {
                    _initialSectorId = string.Empty;
                    ClassicSectorId = string.Empty;
                    MobileNetworkId = string.Empty;
                    HbsNetworkId = string.Empty;
                    HbsSectorId = string.Empty;
                    return;
                }
                    // Every layout is filled from the same value, so changing Mode afterwards
                    // still yields a consistent id.
                    _initialSectorId = value;
                    ClassicSectorId = value;
                    // The first up to four characters become the network id; for example,
                    // "ABCD1234" gives "ABCD", and "AB" gives "AB".
                    MobileNetworkId = value.Substring(0, Math.Min(MIN_NETID_LENGTH, value.Length));
                    HbsNetworkId = value.Substring(0, Math.Min(MIN_NETID_LENGTH, value.Length));
                // With exactly four characters HbsSectorId becomes empty. A shorter value leaves
                // HbsSectorId at its previous content.
                if (value.Length >= 4)
                {
                    HbsSectorId = value.Substring(MIN_NETID_LENGTH, value.Length - MIN_NETID_LENGTH);
                }
                // SecIdChangeEnabled is re-read by the view after a new non-empty value is
                // applied.
                NotifyOfPropertyChange(() => SecIdChangeEnabled);
            }
        }

        /// <summary>
        /// Validation enabled flag
        /// </summary>
        public bool ValidationEnabled
        {
            get { return _validationEnabled; }
            set
            {
                // Raising change notifications for the current layout's fields makes WPF query the
                // IDataErrorInfo indexer again, so errors appear or clear as soon as validation is
                // toggled.
                _validationEnabled = value;
                switch (Mode)
                {
                    case SectorIdModes.Classic:
                        NotifyOfPropertyChange(()=> ClassicSectorId);
                        break;
                    case SectorIdModes.Hbs:
                        NotifyOfPropertyChange(() => HbsNetworkId);
                        NotifyOfPropertyChange(()=> HbsSectorId);
                        break;
                    case SectorIdModes.Mobile:
                        NotifyOfPropertyChange(() => MobileNetworkId);
                        break;
                }
            }
        }

        /// <summary>
        /// Sector id change enable flag
        /// </summary>
        public bool SecIdChangeEnabled
        {
            get
            {
                // Without a model, or inside the activation wizard, the id is always editable.
                if (Model == null) return true;
                if (IsActivationWizard) return true;
                // A BTS is editable only when down or inactive, and a direct CPE only when
                // disconnected or down; any other model type gives false.
                return (Model is IBts && (((IBts)Model as IBts).Status == BLConsts.eBtsStates.eBDown || ((IBts)Model as IBts).Status == BLConsts.eBtsStates.eBInactive))
                    || ((Model is ICpeDirect) && ((Model as ICpeDirect).LinkState == BLConsts.eCpeStates.eCDiscon || (Model as ICpeDirect).LinkState == BLConsts.eCpeStates.eCDown));
            }
        }

        /// <summary>
        /// Flag that detrmines if data entered bu user is differ than initial sector id.
        /// </summary>
        public bool IsDirty
        {
            // Requires _initialSectorId to be set first, because Equals is called on it and it
            // starts as null.
            get { return !_initialSectorId.Equals(FullSectorId); }
        }
        /// <summary>
        /// Sector id,Network ID, and LinkID visibility.
        /// </summary>
        public bool IsSectorIdVisible { get; set; }

        /// <summary>
        /// Error on Sector ID or LinkID
        /// </summary>
        public bool HaveError
        {
            get
            {
                // Unlike the indexer, this check ignores ValidationEnabled and IsSectorIdVisible
                // and always runs the current layout's rules.
                string errorMsg;
                bool isPassed = true;
                switch (Mode)
                {
                    case SectorIdModes.Classic:
                        isPassed = ErrorValidation(PropName(() => ClassicSectorId), out errorMsg);
                        break;
                    case SectorIdModes.Hbs:
                        isPassed = ErrorValidation(PropName(() => HbsNetworkId), out errorMsg);
                        // Because of &=, Hbs mode has an error if either the network part or the
                        // sector part fails.
                        isPassed &= ErrorValidation(PropName(() => HbsSectorId), out errorMsg);
                        break;
                    case SectorIdModes.Mobile:
                        isPassed = ErrorValidation(PropName(() => MobileNetworkId), out errorMsg);
                        break;
                }
                return !isPassed;
            }
        }

        /// <summary>
        /// Sets IsSmallControl flag
        /// </summary>
        public bool IsSmallControl
        {
            set { _isSmallControl = value; }
        }

        /// <summary>
        /// Indicates the width of the first column.
        /// </summary>
        public int FirstColumnWidth
        {
            get
            {
                // 150 in the normal layout, 100 when IsSmallControl was set to true.
                if (!_isSmallControl)
                {
                    return 150;
                }
                else
                {
                    return 100;
                }
            }
        }

        public string TitleForId
        {
            get
            {
                // Point-to-point CPE and BTS models show the Link ID title; every other model
                // shows Sector ID.
                if (Model is ICpePtp || Model is IBtsPtp)
                {
                    return GlobalResource.genTxt_LinkID;
                }
                return GlobalResource.genTxtSectorId;
            }
        }

        public string TitleForIdHbsMode
        {
            get
            {
                if (Model is ICpePtp || Model is IBtsPtp)
                {
                    return GlobalResource.genTxt_LinkID;
                }
                return GlobalResource.genTxtSectorId;
            }
        }

        /// <summary>
        /// Readable only inside the class; when true, SecIdChangeEnabled always returns true.
        /// </summary>
        public bool IsActivationWizard { private get; set; }

        public IRuntimeSettings Settings { get; private set; }

        /// <summary>
        /// Handles sectore id logic and UI for different configuration modes
        /// </summary>
        /// <param name="device">CPE/BTS</param>
        public SectorIdViewModel(IDevice device)
            : base(device)
        {
            // Setting Mode here also makes the classic layout visible by default.
            Mode = SectorIdModes.Classic;
            Settings = IoC.Get<IRuntimeSettings>();
        }

        /// <summary>
        /// Validates sector id according to the current mode.
        /// </summary>
        /// <param name="columnName">Presents the name of the field that need to be validated</param>
        /// <param name="errorMsg">Error message that should be displayed</param>
        /// <returns>True if validated successfully.</returns>
        private bool ErrorValidation(string columnName, out string errorMsg)
        {
            errorMsg = string.Empty;
            bool retVal = true;
            // The names come from PropName, so they match the property names; any other name
            // passes with an empty message.
            switch (columnName)
            {
                case "HbsNetworkId":
                    // The strictness flag passed to each helper is true only when the id differs
                    // from the baseline and Unicode input is off.
                    retVal = UiHelper.InputNetworkIdValidation(HbsNetworkId, MIN_NETID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg);
                    break;
                case "HbsSectorId":
                    // For CPE models an empty Hbs sector id is accepted even when the helper
                    // rejects it.
                    if (Model is ICpe)
                    {
                        retVal = UiHelper.InputSectorIdValidation(HbsSectorId, MIN_NETID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg) || HbsSectorId.Length == 0;
                    }
                    else
                    {
                        retVal = UiHelper.InputSectorIdValidation(HbsSectorId, MIN_NETID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg);
                    }
                    break;
                case "ClassicSectorId":
                    // For a point-to-point CPE with secured sync support, exactly four characters
                    // or an empty id also pass; for example, "ABCD" is accepted even though it is
                    // shorter than the minimum of 8.
                    if (Model is ICpePtp && ((ICpePtp)Model).Support.SecuredSyncSupported)
                    {
                        retVal = UiHelper.InputSectorIdValidation(ClassicSectorId, MIN_SSID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg) || ClassicSectorId.Length == MIN_NETID_LENGTH || ClassicSectorId.Length == 0;
                    }
                    else
                    {
                        retVal = UiHelper.InputSectorIdValidation(ClassicSectorId, MIN_SSID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg);
                    }
                    break;
                case "MobileNetworkId":
                    // The mobile network id goes through the sector id helper with the
                    // four-character minimum.
                    retVal = UiHelper.InputSectorIdValidation(MobileNetworkId, MIN_NETID_LENGTH, IsDirty && !Settings.IsUnicodeEnabled, ref errorMsg);
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// Updates initial sector id with confured value.
        /// </summary>
        public void UpdateInitialValues()
        {
            // After the configured value is applied, IsDirty reads false until the user edits
            // again.
            _initialSectorId = FullSectorId;
        }

        /// <summary>
        /// Turns a property expression into its name string; HaveError uses it to build the names
        /// that ErrorValidation matches.
        /// </summary>
        public string PropName<TProperty>(Expression<Func<TProperty>> exp)
        {
            return this.GetPropertyName(exp);
        }

        #region IDataErrorInfo Members

        /// <summary>
        /// Always empty, so no object-level error is ever reported.
        /// </summary>
        public string Error { get { return String.Empty; } }

        /// <summary>
        /// Process validation of sector Id and LingID fields.
        /// </summary>
        /// <param name="columnName">Name of the field that should be validated</param>
        /// <returns>Error message.</returns>
        public string this[string columnName]
        {
            get
            {
                // With validation off, every field reports no error.
                if (!ValidationEnabled)
                {
                    return String.Empty;
                }
                string errorMsg = String.Empty;
                string fullSectorId = FullSectorId;
                // The whole assembled id is checked first, and its message is returned whichever
                // field asked.
                if (!UiHelper.TxtBoxValidation(fullSectorId, out errorMsg))
                {
                    return errorMsg;
                }
                // When the id is hidden, or when EqualsToAll holds for the baseline and the empty
                // string, the message left by TxtBoxValidation is returned without the per-field
                // rules.
                if (!IsSectorIdVisible || fullSectorId.EqualsToAll(_initialSectorId, String.Empty))
                {
                    return errorMsg;
                }
                // Only the message matters to the view, so the pass/fail result is ignored.
                ErrorValidation(columnName, out errorMsg);
                return errorMsg;
            }
        }
        #endregion
    }
}
