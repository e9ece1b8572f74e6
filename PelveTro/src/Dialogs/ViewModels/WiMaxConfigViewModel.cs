/*
 * Backs the WiMax coexistence settings of a base-station dialog, wrapping an IBts model together
 * with an IWiMax snapshot of its saved configuration. Init must run first: it stores the snapshot
 * and loads the enabled flag, standard, channel bandwidth and ratio from it. ShareDataHelper must
 * be assigned before Init, because setting IsWiMaxEnabled writes through to it. IsDirty compares
 * the edited values against the snapshot. SetData pushes the changes to the model, and
 * UpdateInitialValues afterwards makes the edited values the new baseline. CheckWimaxAlerts sets
 * WiMaxAlert and Instructions, which in turn drive IsWiMaxConfigEnabled, IsViewExpanded and
 * IsErrorOnPage.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
internal class WiMaxConfigViewModel : ObjectViewModel<IBts>, System.ComponentModel.IDataErrorInfo
{
    #region members

    private bool _beginValidation;

    private bool _isErrorOnPage;

    private bool _isWiMaxEnabled;

    /// <summary>
    /// Enabled state as loaded by Init or last committed by UpdateInitialValues; IsDirty, SetData
    /// and CreateWarningMessage compare against it to detect an enable/disable toggle.
    /// </summary>
    private bool _isWiMaxEnabledInit;

    /// <summary>
    /// Snapshot of the saved configuration, assigned in Init. IsDirty, SetData, UpdateInitialValues
    /// and CheckWimaxAlerts dereference it, so none of them may run before Init.
    /// </summary>
    private IWiMax _wiMaxInitData;

    private WiMaxStandards _selectedStandard;

    private readonly List<string> _standardsList;

    private readonly List<string> _wiMaxCbwList;

    private WiMaxCbws _selectedWiMaxCbw;

    /// <summary>
    /// Ratio choices offered only while the bandwidth is CBW_5 or CBW_10; _wiMaxRatioList serves
    /// every other bandwidth.
    /// </summary>
    private readonly List<string> _wiMaxRatio510List;

    private readonly List<string> _wiMaxRatioList;

    private WiMaxERatios _wiMaxRatioE;

    /// <summary>
    /// Only one of _wiMaxRatioD and _wiMaxRatioE is in use at a time, chosen by the selected
    /// standard; the E ratio is stored to the snapshot as its enum cast to int.
    /// </summary>
    private int _wiMaxRatioD;

    private string _instructions;

    internal bool IsDirty
    {
        // Returns true on an enable toggle. When WiMax stays disabled, it returns false without
        // comparing standard, bandwidth or ratio. Otherwise it compares those three, and only the
        // ratio matching the current standard is checked.
        get
        {
            if (!IsWiMaxEnabled.Equals(_isWiMaxEnabledInit))
            {
                return true;
            }

            if (!IsWiMaxEnabled)
            {
                return false;
            }

            if (WiMaxStandard != _wiMaxInitData.Standard)
            {
                return true;
            }

            if (WiMaxCbw != _wiMaxInitData.CbwIndex)
            {
                return true;
            }
            if (WiMaxStandard == WiMaxStandards.StandardD)
            {
                if (WiMaxRatioD != _wiMaxInitData.Ratio) return true;
            }
            else
            {
                if ((int)WiMaxRatioE != _wiMaxInitData.Ratio) return true;
            }

            return false;
        }
    }

    #endregion

    #region properties

    public BtsPageDataHelper ShareDataHelper { get; set; }

    public bool IsWiMaxEnabled
    {
        get
        {
            return _isWiMaxEnabled;
        }

        set
        {
            // Mirrored into ShareDataHelper so that other pages sharing the helper see the flag;
            // throws if the helper is still null.
            _isWiMaxEnabled = value; ShareDataHelper.WiMaxEnabled = value;
            NotifyOfPropertyChange(() => IsWiMaxEnabled);
        }
    }

    public string Instructions
    {
        get
        {
            return _instructions;
        }

        set
        {
            _instructions = value; NotifyOfPropertyChange(() => Instructions);
            // InstructionsRequired is derived here rather than computed in its getter, so it is
            // true exactly when Instructions is non-empty.
            InstructionsRequired = !string.IsNullOrEmpty(_instructions); NotifyOfPropertyChange(() => InstructionsRequired);
        }
    }

    public bool InstructionsRequired { get; private set; }

    public WiMaxStandards WiMaxStandard
    {
        get
        {
            return _selectedStandard;
        }

        set
        {
            if (_selectedStandard == value) return;
            _selectedStandard = value; NotifyOfPropertyChange(() => WiMaxStandard);
            // Which ratio property and title apply depends on the standard, so all three are
            // refreshed whenever it changes.
            NotifyOfPropertyChange(() => WiMaxRatioD); NotifyOfPropertyChange(() => WiMaxRatioE);
            NotifyOfPropertyChange(() => RatioTitle);
        }
    }

    public List<string> Standards
    {
        get
        {
            return _standardsList;
        }
    }

    public List<string> WiMaxCbwList
    {
        get
        {
            return _wiMaxCbwList;
        }
    }

    public WiMaxCbws WiMaxCbw
    {
        get
        {
            return _selectedWiMaxCbw;
        }

        set
        {
            if (_selectedWiMaxCbw == value) return;
            var oldCbw = _selectedWiMaxCbw;
            _selectedWiMaxCbw = value;
            // Leaving CBW_5 or CBW_10 for any bandwidth other than its partner swaps in the
            // general ratio list and resets the ratio to ENone. Entering CBW_5 or CBW_10 from
            // another bandwidth swaps in the 5/10 list with ENone2. Example: 5→7 gives the general
            // list, 3.5→10 gives the 5/10 list, and 5→10 or 7→14 leaves the list and ratio
            // untouched.
            if (oldCbw == WiMaxCbws.CBW_5 && _selectedWiMaxCbw != WiMaxCbws.CBW_10 ||
                oldCbw == WiMaxCbws.CBW_10 && _selectedWiMaxCbw != WiMaxCbws.CBW_5)
            {
                WiMaxRatioList.Clear(); WiMaxRatioList.AddRange(_wiMaxRatioList);
                WiMaxRatioE = WiMaxERatios.ENone;
            }
            else
            {
                if (oldCbw != WiMaxCbws.CBW_5 && oldCbw != WiMaxCbws.CBW_10 &&
                    (_selectedWiMaxCbw == WiMaxCbws.CBW_5 || _selectedWiMaxCbw == WiMaxCbws.CBW_10))
                {
                    WiMaxRatioList.Clear(); WiMaxRatioList.AddRange(_wiMaxRatio510List);
                    WiMaxRatioE = WiMaxERatios.ENone2;
                }
            }
            NotifyOfPropertyChange(() => WiMaxCbw);
        }
    }

    public ObservableCollection<string> WiMaxRatioList { get; private set; }

    public WiMaxERatios WiMaxRatioE
    {
        get
        {
            return _wiMaxRatioE;
        }

        set
        {
            _wiMaxRatioE = value; NotifyOfPropertyChange(() => WiMaxRatioE);
        }
    }

    public int WiMaxRatioD
    {
        get
        {
            return _wiMaxRatioD;
        }

        set
        {
            _wiMaxRatioD = value; NotifyOfPropertyChange(() => WiMaxRatioD);
        }
    }

    public string RatioTitle
    {
        get
        {
            // The D standard edits a percentage ratio, while other standards edit a slot count
            // from WiMaxRatioList, so the label follows the standard.
            if (WiMaxStandard == WiMaxStandards.StandardD) return "WiMax DL Ratio [%]";
            return "WiMax UL Slots (DL/UL Ratio)";
        }
    }
    public bool IsWiMaxAlertVisible
    {
        get
        {
            return !string.IsNullOrEmpty(_wiMaxAlert);
        }
    }

    private bool _isWiMaxConfigEnabled;

    public bool IsWiMaxConfigEnabled
    {
        get
        {
            return _isWiMaxConfigEnabled;
        }

        set
        {
            _isWiMaxConfigEnabled = value;
            NotifyOfPropertyChange(() => IsWiMaxConfigEnabled);
        }
    }

    private string _wiMaxAlert;

    public string WiMaxAlert
    {
        get
        {
            return _wiMaxAlert;
        }

        set
        {
            // A non-empty alert expands the view and locks the configuration controls; clearing it
            // unlocks them. IsErrorOnPage and CheckWimaxAlerts read IsWiMaxConfigEnabled.
            _wiMaxAlert = value;
            if (!string.IsNullOrEmpty(_wiMaxAlert))
            {
                IsViewExpanded = true;
                IsWiMaxConfigEnabled = false;
            }
            else
            {
                IsWiMaxConfigEnabled = true;
            }
            NotifyOfPropertyChange(() => WiMaxAlert); NotifyOfPropertyChange(() => IsWiMaxAlertVisible);
        }
    }

    private bool _isViewExpanded;

    public bool IsViewExpanded
    {
        get
        {
            return _isViewExpanded;
        }

        set
        {
            _isViewExpanded = value; NotifyOfPropertyChange(() => IsViewExpanded);
        }
    }
    #endregion

    #region c'tors

    public WiMaxConfigViewModel(IBts device) :
        base(device)
    {
        IsViewExpanded = false;
        _standardsList = new List<string>
                          {
                              GlobalResource.WimaxDStandard,
                              GlobalResource.WimaxEStandard
                          };
        _wiMaxCbwList = new List<string> { "3.5", "5", "7", "10", "14" };
        _wiMaxRatio510List = new List<string> { "3 (38 - 9)", "4 (35 - 12)", "5 (32 - 15)", "6 (29 - 18)", "7 (26 - 21)", "8 (23 - 24)" };
        _wiMaxRatioList = new List<string> { "3 (24 - 9)", "4 (21 - 12)", "5 (18 - 15)", "6 (15 - 18)" };
        WiMaxRatioList = new ObservableCollection<string>();
    }

    #endregion

    #region methods

    /// <summary>
    ///// Updates the initial values to be the same as current values (used in save).
    /// </summary>
    internal void UpdateInitialValues(int currentCbw)
    {
        // Intended to follow a successful save: after this, IsDirty is false and SetData sees no
        // change until the user edits again. The ratio passed is picked by the current standard.
        _isWiMaxEnabledInit = IsWiMaxEnabled;
        _wiMaxInitData.UpdateConfigurationValues(WiMaxStandard, WiMaxCbw,
                                                 WiMaxStandard == WiMaxStandards.StandardD ? WiMaxRatioD : (int)WiMaxRatioE,
                                                 currentCbw);

        // Clearing Instructions also resets InstructionsRequired through its setter.
        Instructions = string.Empty;
    }

    internal bool IsValidCbw(int currentCbw)
	{
		// Only these radio bandwidths allow WiMax coexistence; any other value, e.g. 20, makes
		// SetData skip its writes while enabled and makes CheckWimaxAlerts raise an alert.
		return (currentCbw == 10) ||
               (currentCbw == 5) ||
               (currentCbw == 7) ||
               (currentCbw == 14);
    }

    internal void SetData(int currentCbw, bool isCbwChanged)
    {
        // While enabled, nothing at all is written for an unsupported bandwidth. Disabling still
        // goes through, whatever the bandwidth.
        if (IsWiMaxEnabled && !IsValidCbw(currentCbw)) return;

        if (!IsWiMaxEnabled.Equals(_isWiMaxEnabledInit))
        {
            // The pulse type is written only on an enable toggle. When the channel bandwidth is
            // also being changed, the write is queued in the shared dictionary under ChannelBW
            // instead of being sent directly, so it is tied to the bandwidth change.
            if (IsWiMaxEnabled)
            {
                if (isCbwChanged) ShareDataHelper.AddObjectToSetDictionary(MibAttributes.ChannelBW, new SetDataObj(MibAttributes.HssDesiredPulseType, GlobalConsts.eHSSExtPulseTypes.WiMAX, 0));
                else Model.SetAttributeData(MibAttributes.HssDesiredPulseType, (int)GlobalConsts.eHSSExtPulseTypes.WiMAX);
            }
            else
            {
                if (isCbwChanged) ShareDataHelper.AddObjectToSetDictionary(MibAttributes.ChannelBW, new SetDataObj(MibAttributes.HssDesiredPulseType, GlobalConsts.eHSSExtPulseTypes.None, 0));
                else Model.SetAttributeData(MibAttributes.HssDesiredPulseType, (int)GlobalConsts.eHSSExtPulseTypes.None);
            }
        }

        //send if the configuration was modified
        bool wasModified = (WiMaxStandard != _wiMaxInitData.Standard || !(WiMaxCbw == _wiMaxInitData.CbwIndex));

        if (WiMaxStandard == WiMaxStandards.StandardD)
        {
            if (WiMaxRatioD != _wiMaxInitData.Ratio) wasModified = true;
        }
        else
        {
            if ((int)WiMaxRatioE != _wiMaxInitData.Ratio) wasModified = true;
        }

        // A radio bandwidth change counts as a modification even with identical WiMax settings,
        // since the cookie value and the computed Tx ratio take currentCbw as input.
        if (currentCbw != _wiMaxInitData.RadioCbw) wasModified = true;

        // Disabling never rewrites the cookie or the Tx ratio. Those are sent only while enabled
        // and when the settings changed or WiMax was just enabled.
        if (IsWiMaxEnabled && (wasModified || (!IsWiMaxEnabled.Equals(_isWiMaxEnabledInit))))
        {
            string strCookieVal = Model.WiMax.BuildValueForCookie(WiMaxStandard, WiMaxCbw,
                                                                  WiMaxStandard == WiMaxStandards.StandardD ? WiMaxRatioD : (int)WiMaxRatioE,
                                                                  currentCbw);

            // The cookie is updated before TxRatioDesired is set, and both receive values built
            // from the same standard, bandwidth index, ratio and radio bandwidth.
            Model.UpdateCookieValue(GlobalConsts.eGeneralCookie5K.WIMAX_CONFIG_USED, strCookieVal);

            int set5KCbw = Model.WiMax.CalculateTxRatio(WiMaxStandard, WiMaxCbw,
                                                         WiMaxStandard == WiMaxStandards.StandardD ? WiMaxRatioD : (int)WiMaxRatioE,
                                                         currentCbw);

            Model.SetAttributeData(MibAttributes.TxRatioDesired, set5KCbw);
        }
    }

    internal void UpdateDataHelperValues()
    {
        var bth = ShareDataHelper;
    }

    internal string CreateWarningMessage(int currentCbw, out bool resync)
    {
        // The message is always returned empty. resync is true only when the enabled state differs
        // from the last committed one.
        resync = false;
        string message = string.Empty;

        if (!IsWiMaxEnabled.Equals(_isWiMaxEnabledInit))
        {
            resync = true;
        }

        return message;
    }

    #endregion

    #region Validation
    public bool ValidationEnabled
    {
        get
        {
            return _beginValidation;
        }

        set
        {

            // Turning validation on is immediately undone while _isErrorOnPage is set; the indexer
            // clears that flag when it runs with validation on.
            _beginValidation = value;
            if (!_beginValidation) return;
            if (_isErrorOnPage)
            {
                // page has error
                _beginValidation = false;


            }
        }
    }

    public bool IsErrorOnPage
    {
        get
        {
            // A page error exists only while WiMax is enabled and an alert is showing. An alert
            // alone does not block a page where WiMax is off.
            return (IsWiMaxEnabled && !string.IsNullOrEmpty(WiMaxAlert));
        }
    }

    public string this[string columnName]
    {
        get
        {

            // Column validation never reports an error text; with validation on, it only resets
            // the page error flag.
            if (!ValidationEnabled)
            {
                return string.Empty;
            }

            _isErrorOnPage = false;
            return string.Empty;
        }
    }

    public string Error
    {
        get
        {
            return string.Empty;
        }
    }
    #endregion

    internal void Init(IWiMax data)
    {
        _wiMaxInitData = data;
        // The enabled flag comes from the model's HSS external pulse type rather than from the
        // snapshot, and it seeds both the live and the committed value.
        IsWiMaxEnabled = _isWiMaxEnabledInit = (Model.HssData.ExternalPulseType == GlobalConsts.eHSSExtPulseTypes.WiMAX);
        // Setting the bandwidth here can run the list-swapping logic of its setter, so the ratio
        // list is rebuilt explicitly afterwards and the ratio is assigned last, overriding any
        // reset the setter made.
        WiMaxCbw = _wiMaxInitData.CbwIndex;
        WiMaxStandard = _wiMaxInitData.Standard;
        WiMaxRatioList.Clear();
        if ((WiMaxCbw == WiMaxCbws.CBW_5) || (WiMaxCbw == WiMaxCbws.CBW_10))
        {
            WiMaxRatioList.AddRange(_wiMaxRatio510List);
        }
        else
        {
            WiMaxRatioList.AddRange(_wiMaxRatioList);
        }
        if (WiMaxStandard == WiMaxStandards.StandardD) WiMaxRatioD = _wiMaxInitData.Ratio;
        else WiMaxRatioE = (WiMaxERatios)_wiMaxInitData.Ratio;
    }

    internal void CheckWimaxAlerts(int channelBw)
    {
        // Clearing the alert first re-enables the configuration controls, so each call starts from
        // a clean state before the checks below.
        WiMaxAlert = string.Empty;
        Instructions = string.Empty;

        if (!IsValidCbw(channelBw))
        {
            WiMaxAlert = "WiMax coexistence not compatible with CBW different from 5MHz or 7MHz or 10Mhz or 14MHz. Select correct channel Bandwidth.";
        }

        if (ShareDataHelper != null)
        {
            // The HSS alert fires when the operating state is neither sync acquisition nor sync
            // tracking, when the sync protocol is not GSS, or when the Tx phase is phase 2.
            bool incorrectState = (ShareDataHelper.HssOperationState != GlobalConsts.eHSSOperatingStates.SYNC_ACQUISITION &&
                                   ShareDataHelper.HssOperationState != GlobalConsts.eHSSOperatingStates.SYNC_TRACKING);
            bool incorrectSync = ShareDataHelper.SyncProtocol != GlobalConsts.HssSyncProtocols.HSS_GSS_PROTOCOL;
            bool incorrectPhase = ShareDataHelper.TxPhase == GlobalConsts.eTxPhase.txPhase2;

            if (incorrectState || incorrectSync || incorrectPhase)
            {
                // When the bandwidth alert is already set, this message is appended after a blank
                // line, so both can appear together.
                WiMaxAlert = (WiMaxAlert.Equals(string.Empty)) ? "WiMax coexistence will not work with HSS protocol different from GSS Normal. Change configuration in HSS tab." : WiMaxAlert + "\n\nWiMax coexistence will not work with HSS protocol different from GSS Normal. Change configuration in HSS tab.";
            }
        }

        // Runs only when no alert locked the controls. It computes the Tx ratio from the
        // snapshot's saved ratio and the given bandwidth, rounds it, and compares it with the
        // model's current asymmetric ratio; any mismatch sets Instructions and so
        // InstructionsRequired.
        if (IsWiMaxEnabled && IsWiMaxConfigEnabled && _wiMaxInitData.CalculateTxRatio(WiMaxStandard, WiMaxCbw, _wiMaxInitData.Ratio, channelBw).GetRounded() !=
            Model.AsymmetricConfig.CurrentRatio)
        {
            Instructions = "Fill required WiMax paramenetrs to configure the ODU " +
                           GlobalResource.ctlTxRatioConfigTxt_grpTxRatio;
        }
    }

    internal void OnActivate()
    {

    }
}
}
