/*
 * Handles the mobility page for a CPE edited directly, where alerts depend on the CPE's own link
 * state and not on other devices in a sector. InitPageFields fills the type combo and fixed
 * options, builds a four-row levels table, then hands over to the base initialization. The three
 * Check overrides queue alerts on the shared MultipleAlertsManager when the user changes the
 * level, the type or the allowable values.
 */
using System.Collections.Generic;
using WmuxDALIntefaces;
using WmuxCommonCS;
using Caliburn.Micro;
using Consts = WmuxCommonCS.BLConsts;

namespace PelveTro.Dialogs.ViewModels
{
    internal class MobilityCpeDirectViewModel : MobilityCpeViewModelBase
    {
        public MobilityCpeDirectViewModel(IDevice device)
            : base(device)
        { }

        protected override void InitPageFields()
        {
            InitMobilityTypeCombo();
            CreateFixedCpeOptions();

            // Rows run Best, Good, Medium, Poor and keep the non-gen4 constructor defaults; no
            // counts or resources are read from a sector for this page.
            LevelsTable = new List<MobilityItem>
                {
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eBest},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eGood},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eMedium},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.ePoor}
                };
            
            base.InitPageFields();
        }

        protected override void CheckLevelChangedMessage()
        {
            // Casts m_device to ICpe. Any link state other than activated yields a warning and
            // marks a resync as required, while an activated link produces no alert.
            if (((ICpe)m_device).LinkState != Consts.eCpeStates.STATE_ACTIVATED)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                               GlobalConsts.eAlertIds.CHANGE_LEVEL_IN_NOT_ACTIVE_FOR_HSU,
                               GlobalConsts.eNodeNames.CPE_ID_STR,
                               GlobalConsts.eSeverities.SEVERITY_WARNING);
                IsResyncRequired = true;
            }
 
        }

        protected override void CheckTypeChangedMessage()
        {
            // Only types that are neither fixed nor residential raise the warning. The check reads
            // the type at SelectedIndex, so SelectedIndex must lie within the combo.
            if (!GlobalMethods.IsFixedHsu(MobilityType[SelectedIndex]) && !GlobalMethods.IsResidentialHsu(MobilityType[SelectedIndex]))
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                GlobalConsts.eAlertIds.CHANGE_NULL_IN_NOT_ACTIVE_FOR_HSU,
                                GlobalConsts.eNodeNames.CPE_ID_STR,
                                GlobalConsts.eSeverities.SEVERITY_WARNING);

            }
        }

        protected override void CheckAllowableChangedMessage()
        {
            // Uses the same link-state test as for level changes, but the alert is critical and no
            // resync flag is set.
            if (((ICpe)m_device).LinkState != Consts.eCpeStates.STATE_ACTIVATED)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                             GlobalConsts.eAlertIds.CHANGE_ALLOWABLE_LOW,
                             GlobalConsts.eNodeNames.CPE_ID_STR,
                            GlobalConsts.eSeverities.SEVERITY_CRITICAL);
            }
        }
    }
}
