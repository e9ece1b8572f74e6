/*
 * Builds the mobility page for a CPE in the context of its sector, checking the selection against
 * the other CPEs that the data access layer reports. The constructor fetches the sector from the
 * IoC container and records whether the device is a residential HSU. InitPageFields then fills the
 * combo and options and derives a levels table whose counts and resources come from sector CPEs of
 * one chosen type. The Check overrides use that table and the sector's CPE list to decide which
 * alerts to queue, and AddDirtyValuestToSetList adds a sector ID write when the type becomes
 * roaming.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.ViewModels;
using Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxCommonCS;
using BraveRo;
using Consts = WmuxCommonCS.BLConsts;

namespace PelveTro.Dialogs.ViewModels
{
    internal class MobilityCpeViewModel : MobilityCpeViewModelBase
    {
        protected readonly ISector _sector;

        public bool IsResidentialHsu { get; private set; }

        public MobilityCpeViewModel(IDevice device)
            : base(device)
        {
            _sector = IoC.Get<IDataAccess>().Sector ;
            // The device must implement both ICpeRemote and IMobilityDevice, or these casts throw
            // during construction.
            IsResidentialHsu = GlobalMethods.IsResidentialHsu(((IMobilityDevice)(ICpeRemote)device).MobilityType);
        }

        protected override void InitPageFields()
        {
            InitMobilityTypeCombo();
            CreateFixedCpeOptions();
            InitLevelsTable();
            
            base.InitPageFields();
        }

        protected virtual void InitLevelsTable()
        {
            // Fixed HSU wins whenever the combo offers it, otherwise roaming is used, so the table
            // describes one type only. The choice depends on the combo contents at the time this
            // runs, which is after InitMobilityTypeCombo in InitPageFields.
            var type = MobilityType.Contains(Consts.MobilityTypes.eFixedHsu) ? Consts.MobilityTypes.eFixedHsu : Consts.MobilityTypes.eRoamingHsu;
            // This is a deferred query. It is enumerated again for each level below, so each level
            // sees the sector's CPE list as it is at that moment.
            var mobilityDevices = _sector.Cpes.Where(a => ((IMobilityDevice)a).MobilityType == type);
            var table = new List<MobilityItem>
                {
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eBest},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eGood},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.eMedium},
                    new MobilityItem(false) { LevelId = Consts.MobilityLevels.ePoor}
                };

            table.ForEach(item =>
                {
                    item.Type = type;
                    var levelMobilityDevices = mobilityDevices.Where(cpe => ((IMobilityDevice)cpe).MobilityLevel == item.LevelId);
                    // Example: two sector CPEs of the chosen type at eGood, with DL 3 and UL 5 on
                    // the first one, give Count 2, LevelResourceDl 3 and LevelResourceUl 5. A
                    // level with no such CPE gets Count 0 and resources 0.
                    item.Count = levelMobilityDevices.Count();
                    item.LevelResourceDl = item.Count > 0 ? ((ICpe)levelMobilityDevices.First()).NumOfResources.DownLink : 0;
                     item.LevelResourceUl = item.Count > 0 ? ((ICpe)levelMobilityDevices.First()).NumOfResources.UpLink : 0;
                    // Snapshots the filled values so IsDirty compares against them. This also
                    // leaves IsLevelConfigEnabled false for every level that already has CPEs.
                    item.UpdateInitial();
                });

            LevelsTable = table;
        }


        protected override void CheckLevelChangedMessage()
        {
            // A DL resource of 0 marks a level with no CPE of the table's type in the sector, as
            // set by InitLevelsTable, and that gives a blocking alert. A resync is flagged on any
            // level change.
            if ((LevelsTable[SelectedLevelIndex]).LevelResourceDl == 0)
            {
                ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                                      GlobalConsts.eAlertIds.CHANGE_LEVEL_IN_NOT_EXIST,
                                                                            GlobalConsts.eNodeNames.CPE_ID_STR,
                                                    GlobalConsts.eSeverities.SEVERITY_BLOCKING);
            }
            IsResyncRequired = true;
        }

        protected override void CheckTypeChangedMessage()
        {
            if (!GlobalMethods.IsFixedHsu(MobilityType[SelectedIndex]) && !GlobalMethods.IsResidentialHsu(MobilityType[SelectedIndex]))
            {
                // For nomadic types, a blocking alert is queued when no sector CPE has the chosen
                // type. Otherwise the selected level must have DL resources, or a second blocking
                // alert follows.
                if (!_sector.Cpes.Any(cpe => ((IMobilityDevice)cpe).MobilityType == MobilityType[SelectedIndex]))
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                           GlobalConsts.eAlertIds.ADD_NOT_EXIST_CPE_NOMADIC,
                                                GlobalConsts.eNodeNames.CPE_ID_STR,
                                      GlobalConsts.eSeverities.SEVERITY_BLOCKING);
                }
                else if ((LevelsTable[SelectedLevelIndex]).LevelResourceDl == 0)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                           GlobalConsts.eAlertIds.CHANGE_SUB_TYPE2,
                                                GlobalConsts.eNodeNames.CPE_ID_STR,
                                      GlobalConsts.eSeverities.SEVERITY_BLOCKING);
                }
            }
        }

        protected override void CheckAllowableChangedMessage()
        {
            // Raised on every allowable change, unlike the direct page, which alerts only when the
            // link is not activated.
            ConfigurationViewModel.MultipleAlertsManager.AddAlert(
                                        GlobalConsts.eAlertIds.CHANGE_ALLOWABLE_LOW,
                                                GlobalConsts.eNodeNames.CPE_ID_STR,
                                           GlobalConsts.eSeverities.SEVERITY_CRITICAL);
        }

        protected override void AddDirtyValuestToSetList()
        {
            base.AddDirtyValuestToSetList();
            // Runs after the base list is built, so it adds to it. Only a change from the initial
            // type into roaming HSU triggers the sector ID write.
            if (_initialMobilityType != MobilityType[SelectedIndex] && MobilityType[SelectedIndex] == Consts.MobilityTypes.eRoamingHsu)
            {
                if (m_device.Support.NetworkId)
                {
                    // With NetworkId support only the first four characters of the BTS sector ID
                    // are written. This needs an ID at least four characters long, or Substring
                    // throws.
                    m_device.SetAttributeData(MibAttributes.SectorId, ((IDevice)_sector.Bts).SectorId.Substring(0, 4), 0);
                }
                else
                {
                    m_device.SetAttributeData(MibAttributes.SectorId, ((IDevice)_sector.Bts).SectorId, 0);
                }
            }
        }

        public virtual bool UplinkVisibility
        {
            get
            {
                // Casts the sector's BTS to IBts and its Support to ISupportMp. The dynamic
                // bandwidth allocation flag shows the uplink column and splits the header into DL
                // and UL.
                return ((ISupportMp)((IBts)_sector.Bts).Support).DynamicBandwidthAllocation; 
            }
        }
        public virtual string TimeSlotsDLHeader
        {
            get
            {
                return ((ISupportMp)((IBts)_sector.Bts).Support).DynamicBandwidthAllocation ? "Time Slots DL" : "Time Slots" ;
            }
        }
        public virtual string TimeSlotsULHeader
        {
            get
            {
                return "Time Slots UL";
            }
        }
        /// <summary>
        /// Always false on this page. It is virtual, like the other display properties, so derived
        /// pages can override it.
        /// </summary>
        public virtual bool IsGen4Supported
        {
            get
            {
                return false;
            }
        }
    }
}
