/*
 * Backs a dialog that edits the VLAN settings of one CPE port and writes the changes to the base
 * station. The editable values are kept as ints and shown as strings, using marker values to tell
 * an empty field apart from a zero. InitViewFields loads the values from an IVlanPort and turns
 * validation on. The IDataErrorInfo indexer and IsErrorOnPage then check the values against the
 * 2-4094 ID range, the 0-7 priority range and the rule that filter IDs differ. SetVlanParameters
 * compares each value with InitVlanConfig; it either counts the differences (IsDirty) or also
 * sends each changed value with m_bts.SetAttributeData, so InitVlanConfig has to be assigned
 * before either is used.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.ViewModels;
using BraveRo;
using PelveTro.Converters;
using System.Linq.Expressions;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// View model for one port's VLAN settings. The major mode decides which field groups are in
    /// use: provider ID, priority and TPID for PROVIDER_SUB_INF; ingress tag ID and priority plus
    /// up to four egress filters for CVLAN_QINQ; nothing more for Transparent. Implementing
    /// IDataErrorInfo lets WPF bindings ask the indexer for a tooltip message per property.
    /// </summary>
    public class VlanElementViewModel : ObjectViewModel, IDataErrorInfo
    {
        /// <summary>
        /// Shown when a filter ID repeats an earlier filter's ID; returned as is by
        /// IdeticalFiltersProblemMessage.
        /// </summary>
        private const string INVALID_FILTER_VALUES_TOOLTIP = "Filter ID values should be different.";

        /// <summary>
        /// Prefix only; PriorityRangeProblemMessage appends the bounds, giving "VLAN Priority
        /// should be set in the range of 0-7."
        /// </summary>
        private const string INVALID_VLAN_PRIORITY_TOOLTIP = "VLAN Priority should be set in the range of";

        /// <summary>
        /// Prefix completed by ProviderRangeProblemMessage with the ID bounds, e.g. "... in the
        /// range of 2-4094."
        /// </summary>
        private const string INVALID_VLAN_PRIVIDER_ID_TOOLTIP = "VLAN Provider ID should be set in the range of";

        /// <summary>
        /// Prefix completed by TagRangeProblemMessage with the same 2-4094 bounds.
        /// </summary>
        private const string INVALID_VLAN_TAG_ID_TOOLTIP = "VLAN Tag ID should be set in the range of";

        /// <summary>
        /// Prefix for the egress filter range message built by FilterRangeProblemMessage.
        /// </summary>
        private const string INVALID_VLAN_ID_TOOLTIP = "VLAN ID should be set in the range of";

        /// <summary>
        /// Returned for EgressFilterId1 when the EqualsToAll check against the other three filters
        /// and 0 succeeds.
        /// </summary>
        private const string NO_FILTER_ID_IS_SET_TOOLTIP = "No filter VLAN ID is set";

        /// <summary>
        /// Compared against TpidSelectedItem by IsNonStandartTpId; used only in provider mode.
        /// </summary>
        private const string NON_STANDART_TPID = "8100";

        /// <summary>
        /// Lower bound for provider ID, tag ID and egress filter IDs; a filter value of 1 fails
        /// VlanPortValidation.
        /// </summary>
        private const int MIN_VLAN_ID_VAL = 2;

        /// <summary>
        /// Upper bound used with MIN_VLAN_ID_VAL for every VLAN ID check and in the range tooltips.
        /// </summary>
        private const int MAX_VLAN_ID_VAL = 4094;

        /// <summary>
        /// Priority range is MIN_VLAN_PRIORITY_VAL..MAX_VLAN_PRIORITY_VAL inclusive, so 0 is a
        /// valid priority.
        /// </summary>
        private const int MIN_VLAN_PRIORITY_VAL = 0;

        private const int MAX_VLAN_PRIORITY_VAL = 7;
        /// <summary>
        /// Stored value of an egress filter left empty; VlanPortValidation accepts it as the
        /// allowed default, so an empty filter is not a range error.
        /// </summary>
        private const int TAG_DISABLED_VAL = 0;

        /// <summary>
        /// Used only when writing: for fixed or residential HSU types the writes target just this
        /// CPE ID.
        /// </summary>
        private readonly int           _cpeId;
        /// <summary>
        /// Decides in SetVlanParameters whether writes go to this CPE alone or to the CPE IDs the
        /// sector reports for this mobility type and level.
        /// </summary>
        private readonly BLConsts.MobilityTypes _cpeMobilityType;
        private readonly BLConsts.MobilityLevels _cpeMobilityLevel;        
        /// <summary>
        /// Target of every SetAttributeData write and source of Support.Link32Supported; also
        /// exposed through Device.
        /// </summary>
        private readonly IBts m_bts;
        private bool m_isReadOnly;

        /// <summary>
        /// Ingress tag and provider values as edited. -1 means the user cleared the field; the
        /// getters show any negative value as an empty string.
        /// </summary>
        private int m_tagVlanPriority,
                    m_tagVlanId,
                    m_providerVlanPriority,
                    m_providerVlanId;

        /// <summary>
        /// Backing field of VlanMajorMode; SetVlanParameters switches on it, so only the field
        /// groups of the current mode are compared or written.
        /// </summary>
        private eVlanMode m_vlanMode;

        private eVlanEgressMode m_egressMode;

        private eVlanIngressMode m_ingressMode;

        /// <summary>
        /// Egress filter IDs. 0 means not set, -1 means the user typed 0 (shown back as "0"),
        /// anything else is the typed ID.
        /// </summary>
        private int m_egressFilterId1,
                    m_egressFilterId2,
                    m_egressFilterId3,
                    m_egressFilterId4;

        /// <summary>
        /// While false the indexer returns no errors, so the dialog shows no tooltips before
        /// InitViewFields has loaded real values.
        /// </summary>
        private bool m_validationEnabled;

        /// <summary>
        /// Markers compared against the ID in TagOutputUpdate and ProviderOutputUpdate. They start
        /// at 0, so an ID of 0 shows as empty; the first edit of the group sets them to -100, after
        /// which an ID of 0 shows as "0".
        /// </summary>
        private int m_tagModeDisabled,
                    m_providerModeDisabled;

        private IRuntimeSettings m_settings;

        #region visual logic inits

        /// <summary>
        /// Set by the first edit of provider ID or priority; until then the indexer skips the range
        /// check so loaded values are not flagged before the user touches them.
        /// </summary>
        private bool _isProviderModeDirty;
        /// <summary>
        /// Same role as _isProviderModeDirty for the tag ID and tag priority fields.
        /// </summary>
        private bool _isTagModeDirty;

        #endregion

        #region Properties

        public bool IsReadOnly
        {
            get { return m_isReadOnly; }
            set
            {
                m_isReadOnly = value;
                NotifyOfPropertyChange(() => IsReadOnly);
            }
        }
        /// <summary>
        /// Every change, on or off, re-raises change notifications for all validated properties so
        /// WPF asks the indexer again and updates error tooltips. Most setters set this to true for
        /// that refresh, and it also refreshes IsFilterModeEnabled, IsTagModeEnabled and
        /// UntagFilteredVisibility after a mode change.
        /// </summary>
        public bool ValidationEnabled
        {
            get { return m_validationEnabled; }
            set
            {
                m_validationEnabled = value;

                NotifyOfPropertyChange(() => VlanMajorMode);
                NotifyOfPropertyChange(() => ProviderVlanId);
                NotifyOfPropertyChange(() => ProviderVlanPriority);
                NotifyOfPropertyChange(() => VlanIngressMode);
                NotifyOfPropertyChange(() => TagVlanId);
                NotifyOfPropertyChange(() => TagVlanPriority);
                NotifyOfPropertyChange(() => VlanEgressMode);

                NotifyOfPropertyChange(() => EgressFilterId1);
                NotifyOfPropertyChange(() => EgressFilterId2);
                NotifyOfPropertyChange(() => EgressFilterId3);
                NotifyOfPropertyChange(() => EgressFilterId4);

                NotifyOfPropertyChange(() => IsFilterModeEnabled);
                NotifyOfPropertyChange(() => IsTagModeEnabled);

                NotifyOfPropertyChange(() => UntagFilteredVisibility);
            }
        }

        /// <summary>
        /// Page-wide error test, independent of ValidationEnabled, so the dialog can block applying
        /// while any field group of the current mode is invalid. Checks run in order and the first
        /// failure returns true. Unlike the indexer it does not wait for the dirty flags. A cleared
        /// provider or tag ID is stored as -1, passes VlanPortValidation because -1 is the default
        /// allowed value, and is caught later by the empty-string checks.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                // Filter range checks pass 0 as the allowed default, so an unset filter is
                // accepted; a typed 0 (stored as -1) fails because -1 < 2.
                if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId1, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                {
                    return true;
                }
                if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId2, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                {
                    return true;
                }
                if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId3, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                {
                    return true;
                }
                if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId4, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                {
                    return true;
                }
                if (IsProviderModeEnabled && !VlanPortValidation(m_providerVlanId, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL))
                {
                    return true;
                }
                if (IsProviderModeEnabled && !VlanPortValidation(m_providerVlanPriority, MIN_VLAN_PRIORITY_VAL, MAX_VLAN_PRIORITY_VAL))
                {
                    return true;
                }
                if (IsTagModeEnabled && !VlanPortValidation(m_tagVlanId, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL))
                {
                    return true;
                }
                if (IsTagModeEnabled && !VlanPortValidation(m_tagVlanPriority, MIN_VLAN_PRIORITY_VAL, MAX_VLAN_PRIORITY_VAL))
                {
                    return true;
                }
                // Duplicate check: each filter is compared only with the filters before it, so a
                // repeated value is reported once, on the later field.
                if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId2, m_egressFilterId1))
                {
                    return true;
                }
                if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId3, m_egressFilterId1, m_egressFilterId2))
                {
                    return true;
                }
                if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId4, m_egressFilterId1, m_egressFilterId2, m_egressFilterId3))
                {
                    return true;
                }
                // The EqualsToAll check against the other three filters and 0 is the same test
                // that raises the "no filter VLAN ID is set" message on EgressFilterId1.
                if (IsFilterModeEnabled && m_egressFilterId1.EqualsToAll(m_egressFilterId2, m_egressFilterId3, m_egressFilterId4, 0))
                {
                    return true;
                }
                // The string getters return empty for negative values and for an ID equal to the
                // disabled marker, so these checks catch a cleared field.
                if (IsProviderModeEnabled && String.IsNullOrEmpty(ProviderVlanId))
                {
                    return true;
                }
                if (IsProviderModeEnabled && String.IsNullOrEmpty(ProviderVlanPriority))
                {
                    return true;
                }
                if (IsTagModeEnabled && String.IsNullOrEmpty(TagVlanId))
                {
                    return true;
                }
                if (IsTagModeEnabled && String.IsNullOrEmpty(TagVlanPriority))
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Set from the port config in InitViewFields; controls whether TAG_FILTERED is offered and
        /// whether the untag checkboxes can become visible.
        /// </summary>
        public bool UntagFilterSupported { get; private set; }

        /// <summary>
        /// True only in CVLAN_QINQ with a filtered egress mode; outside it the filter getters
        /// return empty strings and filter validation is skipped.
        /// </summary>
        public bool IsFilterModeEnabled
        {
            get { return VlanMajorMode == eVlanMode.CVLAN_QINQ && (VlanEgressMode == eVlanEgressMode.CVLAN_SVLAN_FILTERED || VlanEgressMode == eVlanEgressMode.TAG_FILTERED); }
        }

        public bool IsProviderModeEnabled
        {
            get { return VlanMajorMode == eVlanMode.PROVIDER_SUB_INF; }
        }

        /// <summary>
        /// Tag fields are in use only in CVLAN_QINQ with Tag ingress; Frame ingress leaves them
        /// empty and unvalidated.
        /// </summary>
        public bool IsTagModeEnabled
        {
            get { return VlanMajorMode == eVlanMode.CVLAN_QINQ && VlanIngressMode == eVlanIngressMode.Tag; }
        }

        /// <summary>
        /// Ingress options, turned into display strings in this order by InitVlanWorkModeList.
        /// </summary>
        private readonly List<eVlanIngressMode> _vlanIngressModes = new List<eVlanIngressMode>()
        {
            eVlanIngressMode.Frame,
            eVlanIngressMode.Tag
        };

        /// <summary>
        /// Base egress options; InitViewFields inserts TAG_FILTERED before the last entry when the
        /// port supports untag filtering.
        /// </summary>
        private readonly List<eVlanEgressMode> _vlanEgressModes = new List<eVlanEgressMode>() 
        {
            eVlanEgressMode.PlainNoTag,
            eVlanEgressMode.CVLAN_SVLAN,
            eVlanEgressMode.CVLAN_SVLAN_FILTERED
        };

        /// <summary>
        /// Runs SetVlanParameters in count-only mode, so nothing is written and portIndex 0 is
        /// never used; true when any value of the current mode differs from InitVlanConfig.
        /// </summary>
        public bool IsDirty
        {
            get { return SetVlanParameters(true,0); }
        }

        public IDevice Device
        {
            get { return m_bts; }
        }

        public ObservableCollection<String> TpidData { get; private set; }

        #endregion

        /// <summary>
        /// The runtime type's full name, e.g. "PelveTro.Dialogs.ViewModels.VlanElementViewModel"
        /// for this class.
        /// </summary>
        public String HelpID
        {
            get { return this.GetType().ToString(); }
        }

        /// <summary>
        /// Values as loaded from the device; SetVlanParameters compares against it and takes the
        /// MIB identifiers from its VlanMibDictionary, and ShowAvailableTpIdValues reads its TPID
        /// list from it.
        /// </summary>
        public IVlanPort InitVlanConfig { get; set; }

        #region CTORs

        /// <summary>
        /// Defaults to a fixed CPE at BTS level, so SetVlanParameters writes to this CPE only if
        /// IsFixedHsu accepts the Fixed type.
        /// </summary>
        public VlanElementViewModel(IBts bts, int cpeId)
            :this(bts, cpeId, BLConsts.MobilityTypes.Fixed, BLConsts.MobilityLevels.BTS)
        {}

        public VlanElementViewModel(IBts bts, int cpeId,
            BLConsts.MobilityTypes cpeMobilityType, BLConsts.MobilityLevels cpeMobilityLevel)
        {
            _cpeId = cpeId;
            _cpeMobilityType = cpeMobilityType;
            _cpeMobilityLevel = cpeMobilityLevel;
            m_bts = bts;
            // Runtime settings are resolved from the Caliburn.Micro IoC container at construction.
            m_settings = IoC.Get<IRuntimeSettings>();
            IsReadOnly = true;
            // Fills IngressModes and EgressModes before InitViewFields can insert TAG_FILTERED
            // into the egress list.
            InitVlanWorkModeList();
            // Keeps the indexer silent until InitViewFields turns validation on at its end.
            ValidationEnabled = false;

            IsTpidEnabled = false;
            // Created here so ShowAvailableTpIdValues and HideAvailableTpIdValues can run on any
            // later mode change.
            TpidData = new ObservableCollection<string>();
        }

        #endregion        

        #region interface inits

        /// <summary>
        /// No object-level error; every message comes from the per-property indexer.
        /// </summary>
        public string Error
        {
            get { return null; }
        }

        /// <summary>
        /// Called by WPF binding validation with a property name; returns an empty string for no
        /// error. Some branches return at once and others set result, so a later check in the same
        /// case can replace an earlier message.
        /// </summary>
        public string this[string columnName]
        {
            get 
            {
                if (!ValidationEnabled)
                {
                    return String.Empty;
                }

                var result = String.Empty;

                switch (columnName)
                {
                    // A range failure overrides the "no filter set" message, because it is
                    // assigned second.
                    case "EgressFilterId1":
                        if (IsFilterModeEnabled && m_egressFilterId1.EqualsToAll(m_egressFilterId2,m_egressFilterId3, m_egressFilterId4, 0))
                        {
                            result = FilterIsEmptyProblemMessage;
                        }
                        if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId1, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                        {
                            result = FilterRangeProblemMessage;
                        }
                        break;

                    case "EgressFilterId2":
                        // Range is checked first and returned directly, so a value that is out of
                        // range and also a duplicate shows only the range message.
                        if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId2, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                        {
                            return FilterRangeProblemMessage;
                        }
                        else if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId2, m_egressFilterId1))
                        {
                            result = IdeticalFiltersProblemMessage;
                        }
                        break;
                    case "EgressFilterId3":
                        if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId3, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                        {
                            return FilterRangeProblemMessage;
                        }
                        else if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId3, m_egressFilterId1, m_egressFilterId2))
                        {
                            result = IdeticalFiltersProblemMessage;
                        }
                        break;
                    case "EgressFilterId4":
                        if (IsFilterModeEnabled && !VlanPortValidation(m_egressFilterId4, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL, TAG_DISABLED_VAL))
                        {
                            return FilterRangeProblemMessage;
                        }
                        else if (IsFilterModeEnabled && !VlanFilterValidation(m_egressFilterId4, m_egressFilterId1, m_egressFilterId2, m_egressFilterId3))
                        {
                            result = IdeticalFiltersProblemMessage;
                        }
                        break;
                    // Worked case: the user clears the field, so ProviderInputUpdate stores -1 and
                    // sets the marker to -100. VlanPortValidation(-1, 2, 4094) passes because -1
                    // is its default allowed value, so the second branch applies: -1 != -100 and
                    // the getter returns "", so the range message is shown.
                    case "ProviderVlanId":
                        if (_isProviderModeDirty && IsProviderModeEnabled && !VlanPortValidation(m_providerVlanId, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL))
                        {
                            return ProviderRangeProblemMessage;
                        }
                        else if (IsProviderModeEnabled && (m_providerVlanId != m_providerModeDisabled) && String.IsNullOrEmpty(ProviderVlanId))
                        {
                            result = ProviderRangeProblemMessage;
                        }
                        break;
                    case "ProviderVlanPriority":
                        if (_isProviderModeDirty && IsProviderModeEnabled && !VlanPortValidation(m_providerVlanPriority, MIN_VLAN_PRIORITY_VAL, MAX_VLAN_PRIORITY_VAL, m_tagModeDisabled))
                        {
                            return PriorityRangeProblemMessage;
                        }
                        else if (IsProviderModeEnabled && (m_providerVlanPriority != m_providerModeDisabled) && String.IsNullOrEmpty(ProviderVlanPriority))
                        {
                            result = PriorityRangeProblemMessage;
                        }
                        break;
                    // Same two-step logic as ProviderVlanId, using _isTagModeDirty and
                    // m_tagModeDisabled.
                    case "TagVlanId":
                        if (_isTagModeDirty && IsTagModeEnabled && !VlanPortValidation(m_tagVlanId, MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL))
                        {
                            return TagRangeProblemMessage;
                        }
                        else if (IsTagModeEnabled && (m_tagVlanId != m_tagModeDisabled) && String.IsNullOrEmpty(TagVlanId))
                        {
                            result = TagRangeProblemMessage;
                        }
                        break;
                    case "TagVlanPriority":
                        if (_isTagModeDirty && IsTagModeEnabled && !VlanPortValidation(m_tagVlanPriority, MIN_VLAN_PRIORITY_VAL, MAX_VLAN_PRIORITY_VAL))
                        {
                            return PriorityRangeProblemMessage;
                        }
                        else if (IsTagModeEnabled && (m_tagVlanId != m_tagModeDisabled) && String.IsNullOrEmpty(TagVlanPriority))
                        {
                            result = PriorityRangeProblemMessage;
                        }
                        break;
                }
                return result;
            }
        }
        #endregion

        /// <summary>
        /// True only in provider mode when the selected TPID equals NON_STANDART_TPID.
        /// </summary>
        public bool IsNonStandartTpId
        {
            get { return (m_vlanMode == eVlanMode.PROVIDER_SUB_INF && !String.IsNullOrEmpty(TpidSelectedItem) && TpidSelectedItem.Equals(NON_STANDART_TPID)); }
        }

        /// <summary>
        /// With checkDirty true it only counts the fields of the current mode that differ from
        /// InitVlanConfig. With checkDirty false it also writes each changed field to the MIB entry
        /// found at VlanMibDictionary[field][portIndex], sending enum values as ints. Returns true
        /// if anything differed.
        /// </summary>
        public bool SetVlanParameters(bool checkDirty, int portIndex)
        {
            var dirtyCounter = 0;
            List<int> cpeIDsListForMibConfiguration = null;

            // The target CPE list is built only when writing; fixed or residential HSUs get a list
            // holding just _cpeId, other types get all CPE IDs the sector returns for this
            // mobility type and level.
            if (!checkDirty)
            {
                cpeIDsListForMibConfiguration = WmuxCommonCS.GlobalMethods.IsFixedHsu(_cpeMobilityType) || WmuxCommonCS.GlobalMethods.IsResidentialHsu(_cpeMobilityType) ? new List<int>(){_cpeId} : IoC.Get<IDataAccess>().Sector.GetMobilityCpeIds(_cpeMobilityType, _cpeMobilityLevel);
            }
            switch (m_vlanMode)
            {
                // Transparent mode has no sub-fields, so only the mode itself is compared and
                // written.
                case eVlanMode.Transparent:
                    if (m_vlanMode != InitVlanConfig.VlanMode)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanMode][portIndex], (int) m_vlanMode, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    break;
                case eVlanMode.PROVIDER_SUB_INF:
                    if (m_vlanMode != InitVlanConfig.VlanMode)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanMode][portIndex], (int)m_vlanMode, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    // Provider ID and priority are written to the TagVlanId and TagVlanPriority
                    // MIB entries, the same fields used for the tag values in CVLAN_QINQ.
                    if (m_providerVlanId != InitVlanConfig.ProviderVlanId)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanId][portIndex], m_providerVlanId, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    if (m_providerVlanPriority != InitVlanConfig.ProviderVlanPriority)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanPriority][portIndex], m_providerVlanPriority, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    // TPID is compared only when one is selected; with an empty selection it is
                    // neither counted nor written.
                    if (!String.IsNullOrEmpty(TpidSelectedItem) && !InitVlanConfig.VlanProviderTpid.Equals(TpidSelectedItem))
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanProvideTpid][portIndex], TpidSelectedItem, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    break;
                case eVlanMode.CVLAN_QINQ:
                    if (m_vlanMode != InitVlanConfig.VlanMode)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanMode][portIndex], (int) m_vlanMode, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    if (m_ingressMode != InitVlanConfig.IngressMode)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanIngressMode][portIndex], (int) m_ingressMode, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    // Tag ID and priority are compared only for Tag ingress; in Frame mode their
                    // edited values are left out.
                    if (m_ingressMode == eVlanIngressMode.Tag)
                    {
                        if (m_tagVlanId != InitVlanConfig.TagVlanId)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanId][portIndex], m_tagVlanId, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }
                        if (m_tagVlanPriority != InitVlanConfig.TagVlanPriority)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanPriority][portIndex], m_tagVlanPriority, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }
                    }
                    if (m_egressMode != InitVlanConfig.EgressMode)
                    {
                        if (!checkDirty)
                        {
                            m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.VlanEgressMode][portIndex], (int) m_egressMode, cpeIDsListForMibConfiguration);
                        }
                        dirtyCounter++;
                    }
                    // Filter IDs and the untag bitmap are handled only in the two filtered egress
                    // modes.
                    if (m_egressMode == eVlanEgressMode.CVLAN_SVLAN_FILTERED || m_egressMode == eVlanEgressMode.TAG_FILTERED)
                    {
                        if (m_egressFilterId1 != InitVlanConfig.TagVlanFilter1)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanEgrFilter1][portIndex], m_egressFilterId1, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }
                        if ( m_egressFilterId2 != InitVlanConfig.TagVlanFilter2)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanEgrFilter2][portIndex], m_egressFilterId2, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }
                        if (m_egressFilterId3 != InitVlanConfig.TagVlanFilter3)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanEgrFilter3][portIndex], m_egressFilterId3, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }
                        if (m_egressFilterId4 != InitVlanConfig.TagVlanFilter4)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.TagVlanEgrFilter4][portIndex], m_egressFilterId4, cpeIDsListForMibConfiguration);
                            }
                            dirtyCounter++;
                        }

                        if (m_egressMode == eVlanEgressMode.TAG_FILTERED)
                        {
                            // Builds the bitmap with bit 0 for filter 1 up to bit 3 for filter 4;
                            // untagging filters 1 and 3 gives 1 + 4 = 5.
                            var untagFiltered = 0;
                            if (UntagFiltered1)
                                untagFiltered += 1;
                            if (UntagFiltered2)
                                untagFiltered += 2;
                            if (UntagFiltered3)
                                untagFiltered += 4;
                            if (UntagFiltered4)
                                untagFiltered += 8;

                            if (untagFiltered != InitVlanConfig.UntagFilteredBitmap)
                            {
                                if (!checkDirty)
                                {
                                    m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.UntagFilteredBitmap][portIndex], untagFiltered, cpeIDsListForMibConfiguration);
                                }
                                dirtyCounter++;
                            }
                        }
                        else if (m_bts.Support.Link32Supported)
                        {
                            if (!checkDirty)
                            {
                                m_bts.SetAttributeData(InitVlanConfig.VlanMibDictionary[VlanMibsFields.UntagFilteredBitmap][portIndex], 0, cpeIDsListForMibConfiguration);
                            }
                        }
                    }
                    break;
                default:
                    break;
            }
            return dirtyCounter != 0;
        }

        /// <summary>
        /// Converts each listed egress and ingress mode to its display string with
        /// VlanWorkModeConverter, passing "EgressMode" or "IngressMode" as the converter parameter;
        /// list order follows _vlanEgressModes and _vlanIngressModes.
        /// </summary>
        private void InitVlanWorkModeList()
        {
            var con = new VlanWorkModeConverter();
            EgressModes = new List<string>();
            IngressModes = new List<string>();
            foreach (var value in _vlanEgressModes)
            {
                EgressModes.Add(con.Convert(value, typeof(eVlanEgressMode), "EgressMode", null).ToString());
            }
            foreach (var value in _vlanIngressModes)
            {
                IngressModes.Add(con.Convert(value, typeof(eVlanIngressMode), "IngressMode", null).ToString());
            }
        }

        /// <summary>
        /// Copies the port config into the backing fields directly, skipping the setters, so no
        /// dirty flags are set and no notifications are raised until ValidationEnabled is set at
        /// the end.
        /// </summary>
        internal void InitViewFields(IVlanPort vlanCfg)
        {
            m_vlanMode = vlanCfg.VlanMode;
            m_providerVlanId = vlanCfg.ProviderVlanId;
            m_providerVlanPriority = vlanCfg.ProviderVlanPriority;
            m_ingressMode = vlanCfg.IngressMode;
            m_tagVlanId = vlanCfg.TagVlanId;
            m_tagVlanPriority = vlanCfg.TagVlanPriority;
            m_egressMode = vlanCfg.EgressMode;
            m_egressFilterId1 = vlanCfg.TagVlanFilter1;
            m_egressFilterId2 = vlanCfg.TagVlanFilter2;
            m_egressFilterId3 = vlanCfg.TagVlanFilter3;
            m_egressFilterId4 = vlanCfg.TagVlanFilter4;

            UntagFilterSupported = vlanCfg.UntagFilteredSupported;
            // Puts TAG_FILTERED second to last, giving PlainNoTag, CVLAN_SVLAN, TAG_FILTERED,
            // CVLAN_SVLAN_FILTERED. The untag flags are loaded only when the feature is supported.
            if (UntagFilterSupported && EgressModes.Count > 0)
            {
                var conv = new VlanWorkModeConverter();
                EgressModes.Insert(EgressModes.Count - 1, conv.Convert(eVlanEgressMode.TAG_FILTERED, typeof(eVlanEgressMode), "EgressMode", null).ToString());
                UntagFiltered1 = vlanCfg.UntagFiltered1;
                UntagFiltered2 = vlanCfg.UntagFiltered2;
                UntagFiltered3 = vlanCfg.UntagFiltered3;
                UntagFiltered4 = vlanCfg.UntagFiltered4;
            }

            if (vlanCfg.VlanTpidSupported)
            {
                // The TPID list is enabled only when the current TPID is one of the offered
                // values; otherwise an error is logged and the TPID stays disabled.
                if (vlanCfg.VlanProviderTpidList.Contains(vlanCfg.VlanProviderTpid))
                {
                    IsTpidEnabled = true;
                    // Fills from InitVlanConfig rather than vlanCfg, so InitVlanConfig has to be
                    // assigned before this call for the list to appear.
                    ShowAvailableTpIdValues();
                }
                else
                {
                    GlobalMethods.Log("ERROR::VlanConfigurationViewModel - TPID Data received with Error.", true);
                }
            }
            ValidationEnabled = true;
        }

        /// <summary>
        /// Fills TpidData from InitVlanConfig and selects the current TPID, but only with TPID
        /// enabled and in provider mode. HideAvailableTpIdValues clears the list when another mode
        /// is chosen, so switching back refills it.
        /// </summary>
        private void ShowAvailableTpIdValues()
        {
            if (InitVlanConfig == null || !IsTpidEnabled)
                return;
            if (m_vlanMode != eVlanMode.PROVIDER_SUB_INF)
                return;
            InitVlanConfig.VlanProviderTpidList.ForEach(a =>
            {
                TpidData.Add(a);
            });
            TpidSelectedItem = InitVlanConfig.VlanProviderTpid;
        }

        private void HideAvailableTpIdValues()
        {
            TpidData.Clear();
        }

        #region INFORMATION CONTAINING PROPERTIES

        public eVlanMode VlanMajorMode
        {
            get
            {
                return m_vlanMode;
            }
            set
            {
                // Unknown is ignored, so the previous mode stays selected.
                if (value == eVlanMode.Unknown) return;
                m_vlanMode = value;
                // The TPID list exists only in provider mode; leaving it empties the collection.
                if (m_vlanMode == eVlanMode.PROVIDER_SUB_INF)
                {
                    ShowAvailableTpIdValues();
                }
                else
                {
                    HideAvailableTpIdValues();
                }

                NotifyOfPropertyChange(() => VlanMajorMode);
                // Setting ValidationEnabled refreshes every field group so the fields of the new
                // mode update and show their errors.
                ValidationEnabled = true;
            }
        }

        public string ProviderVlanId
        {
            get
            {
                if (!IsProviderModeEnabled)
                    return String.Empty;
                // The ID is passed as its own disabled key, so an ID of 0 stays blank until the
                // first provider edit moves the marker to -100.
                return ProviderOutputUpdate(m_providerVlanId,m_providerVlanId);
            }
            set
            {
                // Empty input stores -1; unparsable input leaves the old value in place.
                ProviderInputUpdate(value, ref m_providerVlanId);
                _isProviderModeDirty = true;
                ValidationEnabled = true;
            }
        }


        public string ProviderVlanPriority
        {
            get
            {
                if (!IsProviderModeEnabled)
                    return String.Empty;
                // Passes the provider ID as the disabled key, so the priority is shown empty
                // whenever the ID matches the disabled marker.
                return ProviderOutputUpdate(m_providerVlanPriority, m_providerVlanId);
            }
            set
            {
                ProviderInputUpdate(value, ref m_providerVlanPriority);
                _isProviderModeDirty = true;
                ValidationEnabled = true;
            }
        }

        public eVlanIngressMode VlanIngressMode
        {
            get
            {
                return m_ingressMode;
            }
            set
            {
                m_ingressMode = value;
                NotifyOfPropertyChange(() => VlanIngressMode);
                ValidationEnabled = true;
            }
        }
        public string TagVlanId
        {
            get
            {
                if (!IsTagModeEnabled)
                    return String.Empty;
                // Same display rules as ProviderVlanId, using m_tagModeDisabled.
                return TagOutputUpdate(m_tagVlanId,m_tagVlanId);
            }
            set
            {
                TagInputUpdate(value, ref m_tagVlanId);
                _isTagModeDirty = true;
                ValidationEnabled = true;
            }
        }

        public string TagVlanPriority
        {
            get
            {
                if (!IsTagModeEnabled)
                    return String.Empty;
                // Blanked by the tag ID and the disabled marker, not by the priority value itself.
                return TagOutputUpdate(m_tagVlanPriority, m_tagVlanId);
            }
            set
            {
                TagInputUpdate(value, ref m_tagVlanPriority);
                _isTagModeDirty = true;
                ValidationEnabled = true;
            }
        }

        public eVlanEgressMode VlanEgressMode
        {
            get
            {
                return m_egressMode;
            }
            set
            {
                m_egressMode = value;
                NotifyOfPropertyChange(() => VlanEgressMode);
                ValidationEnabled = true;
            }
        }

        public string EgressFilterId1
        {
            get
            {
                // Display follows ConvertFilterOutputValue: 0 shows empty, -1 shows "0".
                if (!IsFilterModeEnabled)
                    return String.Empty;
                return ConvertFilterOutputValue(m_egressFilterId1);
            }
            set
            {
                ConvertFilterInputValue(value, ref m_egressFilterId1);
                // The check reads back through the getter, so the untag flag is cleared both when
                // the field is emptied and when filter mode is off. Empty input stores 0, reads
                // back "", and clears the flag; typing "0" stores -1, reads back "0", and keeps
                // it.
                if (String.IsNullOrEmpty(EgressFilterId1))
                {
                    UntagFiltered1 = false;
                }
                NotifyOfPropertyChange(() => EgressFilterId1);
            }
        }
        public string EgressFilterId2
        {
            get
            {
                if (!IsFilterModeEnabled)
                    return String.Empty;
                return ConvertFilterOutputValue(m_egressFilterId2);
            }
            set
            {
                ConvertFilterInputValue(value, ref m_egressFilterId2);
                if (String.IsNullOrEmpty(EgressFilterId2))
                {
                    UntagFiltered2 = false;
                }
                NotifyOfPropertyChange(() => EgressFilterId2);
            }
        }
        public string EgressFilterId3
        {
            get
            {
                if (!IsFilterModeEnabled)
                    return String.Empty;
                return ConvertFilterOutputValue(m_egressFilterId3);
            }
            set
            {
                ConvertFilterInputValue(value, ref m_egressFilterId3);
                if (String.IsNullOrEmpty(EgressFilterId3))
                {
                    UntagFiltered3 = false;
                }
                NotifyOfPropertyChange(() => EgressFilterId3);
            }
        }
        public string EgressFilterId4
        {
            get
            {
                if (!IsFilterModeEnabled)
                    return String.Empty;
                return ConvertFilterOutputValue(m_egressFilterId4);
            }
            set
            {
                ConvertFilterInputValue(value, ref m_egressFilterId4);
                if (String.IsNullOrEmpty(EgressFilterId4))
                {
                    UntagFiltered4 = false;
                }
                NotifyOfPropertyChange(() => EgressFilterId4);
            }
        }        

        private bool _untagFiltered1;
        private bool _untagFiltered2;
        private bool _untagFiltered3;
        private bool _untagFiltered4;

        public bool UntagFiltered1
        {
            get { return _untagFiltered1; }
            set
            {
                _untagFiltered1 = value;
                NotifyOfPropertyChange(() => UntagFiltered1);
            }
        }
        public bool UntagFiltered2
        {
            get { return _untagFiltered2; }
            set
            {
                _untagFiltered2 = value;
                NotifyOfPropertyChange(() => UntagFiltered2);
            }
        }
        public bool UntagFiltered3
        {
            get { return _untagFiltered3; }
            set
            {
                _untagFiltered3 = value;
                NotifyOfPropertyChange(() => UntagFiltered3);
            }
        }
        public bool UntagFiltered4
        {
            get { return _untagFiltered4; }
            set
            {
                _untagFiltered4 = value;
                NotifyOfPropertyChange(() => UntagFiltered4);
            }
        }
        /// <summary>
        /// Collapsed unless untag filtering is supported and egress mode is TAG_FILTERED; refreshed
        /// through the ValidationEnabled notifications.
        /// </summary>
        public Visibility UntagFilteredVisibility
        {
            get {
                if (!UntagFilterSupported || VlanEgressMode != eVlanEgressMode.TAG_FILTERED)
                {
                    return Visibility.Collapsed;
                }
                return Visibility.Visible;
            }
        }

        #endregion

        #region LIST BINDING PROPERTIES

        /// <summary>
        /// Display strings built once in InitVlanWorkModeList; EgressModes can grow by one entry in
        /// InitViewFields.
        /// </summary>
        public List<string> IngressModes { get; private set; }

        public List<string> EgressModes { get; private set; }

        private string _tpidSelectedItem;
        public string TpidSelectedItem
        {
            get { return _tpidSelectedItem; }
            set
            {
                _tpidSelectedItem = value;
                NotifyOfPropertyChange(() => TpidSelectedItem);
            }
        }

        #endregion

        #region AVAILABILITY BINDING PROPERTIES

        private bool _isTpidEnabled;
        /// <summary>
        /// Set in InitViewFields only when the device supports TPID and reports a listed value;
        /// ShowAvailableTpIdValues does nothing while it is false.
        /// </summary>
        public bool IsTpidEnabled
        {
            get { return _isTpidEnabled; }
            set
            {
                _isTpidEnabled = value;
                NotifyOfPropertyChange(() => IsTpidEnabled);
            }
        }

        #endregion  

        #region UTILS

        /// <summary>
        /// Filter display: a positive ID shows as itself, -1 (a typed 0) shows as "0", and 0 or any
        /// other negative shows as empty.
        /// </summary>
        private string ConvertFilterOutputValue(int val)
        {
            if (val > 0)
            {
                return val.ToString();
            }

            if (val == -1)
            {
                return "0";
            }
            return String.Empty;
        }

        /// <summary>
        /// Filter input: empty stores 0 (not set), unparsable text leaves the old value, "0" stores
        /// -1 so it stays apart from not set, and any other number is stored as typed.
        /// </summary>
        private void ConvertFilterInputValue(string str, ref int valToUpdate)
        {
            if (String.IsNullOrEmpty(str))
            {
                valToUpdate = TAG_DISABLED_VAL;
                return;
            }

            int result;
            if (!int.TryParse(str, out result))
                return;

            valToUpdate = result != 0 ? result : -1;           
        }

        /// <summary>
        /// Any edit moves m_tagModeDisabled to -100, a value no shown tag ID can match, so a real 0
        /// becomes visible afterwards. Empty input stores -1 and unparsable input leaves the value
        /// unchanged.
        /// </summary>
        private void TagInputUpdate(string str, ref int valToUpdate)
        {
            m_tagModeDisabled = -100;
            if (String.IsNullOrEmpty(str))
            {
                valToUpdate = -1;
                return;
            }

            int result;
            if (!int.TryParse(str, out result))
                return;

            valToUpdate = result;
            ValidationEnabled = true;
        }

        /// <summary>
        /// Returns empty for negative values or when the disabled key matches the marker; otherwise
        /// the number as text.
        /// </summary>
        private string TagOutputUpdate(int val,int disabledKey)
        {
            if (val < 0)
            {
                return String.Empty;
            }
            if (disabledKey == m_tagModeDisabled)
            {
                return String.Empty;
            }
            return val.ToString();
        }

        /// <summary>
        /// Same as TagInputUpdate for the provider fields, moving m_providerModeDisabled to -100 on
        /// any edit.
        /// </summary>
        private void ProviderInputUpdate(string str, ref int valToUpdate)
        {
            m_providerModeDisabled = -100;
            if (String.IsNullOrEmpty(str))
            {
                valToUpdate = -1;
                return;
            }

            int result;
            if (!int.TryParse(str, out result))
                return;

            valToUpdate = result;
             ValidationEnabled = true;
        }

        /// <summary>
        /// Same display rules as TagOutputUpdate, against m_providerModeDisabled.
        /// </summary>
        private string ProviderOutputUpdate(int val,int disabledKey)
        {
            if (val < 0)
            {
                return String.Empty;
            }
            if (disabledKey == m_providerModeDisabled)
            {
                return String.Empty;
            }
            return val.ToString();
        }

        /// <summary>
        /// True when the value equals availableDefault or lies within min..max inclusive. With the
        /// default -1, a cleared field passes here and is caught by the empty-string checks; filter
        /// checks pass 0 so that an unset filter passes.
        /// </summary>
        private bool VlanPortValidation(int val,int min,int max,int availableDefault = -1)
        {
            if (val == availableDefault)
            {
                return true;
            }
            if (val < min || val > max)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// An unset filter (0) always passes; otherwise it fails if it equals any of the other
        /// values given. Unused slots default to -1.
        /// </summary>
        private bool VlanFilterValidation(int str1, int str2, int str3 = -1, int str4 = -1)
        {
            if (str1 == 0)
            {
                return true;
            }
            if (str1 == str2 || str1 == str3 || str1 == str4)
            {
                return false;
            }
            return true;
        }

        #endregion

        #region Tooltip problem messages

        /// <summary>
        /// Gives "VLAN ID should be set in the range of 2-4094."
        /// </summary>
        private string FilterRangeProblemMessage
        {
            get
            {
                return String.Format(INVALID_VLAN_ID_TOOLTIP + " {0}-{1}.", MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL);
            }
        }

        private string TagRangeProblemMessage
        {
            get
            {
                return String.Format(INVALID_VLAN_TAG_ID_TOOLTIP + " {0}-{1}.", MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL);
            }
        }

        private string ProviderRangeProblemMessage
        {
            get
            {
                return String.Format(INVALID_VLAN_PRIVIDER_ID_TOOLTIP + " {0}-{1}.", MIN_VLAN_ID_VAL, MAX_VLAN_ID_VAL);
            }
        }

        private string PriorityRangeProblemMessage
        {
            get
            {
                return String.Format(INVALID_VLAN_PRIORITY_TOOLTIP + " {0}-{1}.", MIN_VLAN_PRIORITY_VAL, MAX_VLAN_PRIORITY_VAL);
            }
        }

        private string IdeticalFiltersProblemMessage
        {
            get
            {
                return INVALID_FILTER_VALUES_TOOLTIP;
            }
        }

        /// <summary>
        /// Protected rather than private, unlike the other message properties.
        /// </summary>
        protected string FilterIsEmptyProblemMessage
        {
            get
            {
                return NO_FILTER_ID_IS_SET_TOOLTIP;
            }
        }

        #endregion
    }
}
