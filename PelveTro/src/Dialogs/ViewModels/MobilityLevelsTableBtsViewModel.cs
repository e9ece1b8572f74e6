/*
 * Builds and maintains the downlink timeslot table for the BTS mobility dialog.
 * GenerateMobilityTable counts the sector's mobile and nomadic CPEs at each of four mobility
 * levels and picks the selected type's list as LevelsTable. It then calls UpdateMaxValues, which
 * charges each row's desired CPEs against the BTS downlink resources and derives per-row maxima
 * from what is left. RegistrationEnabled gates registration on that result, and
 * EnqueueRegistrationCommands defers one change-mobility command per CPE into _setOrder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Mobility Configuration Dialog - BTS ViewModel.
    /// </summary>
    public class MobilityLevelsTableBtsViewModel : MobilityLevelsTableBeforeGen4Base
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public MobilityLevelsTableBtsViewModel(IDevice device)
            : base(device)
        {
            // With consecutive timeslots a CPE may use all but one of the model's slots, otherwise
            // half rounded down, so 8 slots gives 7 or 4.
            _maxNumberOfTimeslots = ((IBts)Model).Support.ConsecutiveTimeSlots == true ? Model.MaxNumOfTimeSlots - 1 : Model.MaxNumOfTimeSlots / 2;
            // This minimum also becomes the slot count of any level that has no CPEs.
            _minNumberOfTimeslots = ((IBts)Model).Support.Link32Supported ? 2 : 1;
        }

        /// <summary>
        /// Check if enable registrations.
        /// </summary>
        protected override bool RegistrationEnabled()
        {
            // _availableNumOfTimeSlots is only set by UpdateMaxValues or GenerateMobilityTable, so
            // before either runs this stays false.
            if ((_availableNumOfTimeSlots > 0) && (LevelsTable != null))
            {
                if (LevelsTable.Any(a => a.DesiredCount > 0))
                {
                    // Even with spare slots and a nonzero desired count, a regular user cannot
                    // register.
                    return _settings.UserType != GlobalConsts.eUserType.eRegularUserType;
                }
            }
            return false;
        }

        /// <summary>
        /// Update TS availability and maximum values.
        /// </summary>
        protected override void UpdateMaxValues()
        {
            int occupied = 0;
            _availableNumOfTimeSlots = ((IBts)Model).NumOfResources.DownLink;
            // Each row occupies DesiredCount times its per-CPE slot count; RemainingTimeSlots goes
            // negative when the rows ask for more than the BTS has.
            LevelsTable.ForEach(a => { occupied += a.DesiredCount * a.LevelResourceDl; });
            RemainingTimeSlots = _availableNumOfTimeSlots - occupied;
            LevelsTable.ForEach(a =>
            {
                // A row with no desired CPEs divides as if it had one, which avoids a division by
                // zero.
                int divisor = a.DesiredCount == 0 ? 1 : a.DesiredCount;
                // Remaining slots are split over the row's CPEs and added to the current per-CPE
                // count, then capped; with 6 remaining, 2 slots and 3 CPEs, (6+1)/6 = 1, giving a
                // maximum of 3.
                a.ResourcesMaximumDl = Math.Min(_maxNumberOfTimeslots, a.LevelResourceDl + (RemainingTimeSlots + a.LevelResourceDl - 1) / (a.LevelResourceDl * divisor));
                // This counts how many more CPEs fit at this row's slot count; with 6 remaining
                // and 2 slots per CPE, three more are allowed.
                a.DesiredMaximum = a.DesiredCount + RemainingTimeSlots / a.LevelResourceDl;
            });
        }

        /// <summary>
        /// Generate mobilitytable from model.
        /// </summary>
        protected override void GenerateMobilityTable()
        {
            _availableNumOfTimeSlots = ((IBts)Model).NumOfResources.DownLink;
            // These queries are deferred and are evaluated again inside each per-level loop below.
            var mobileCpes = _sector.Cpes.Where(a => a.MobilityType == BLConsts.MobilityTypes.eMobile);
            var nomadicCpes = _sector.Cpes.Where(a => a.MobilityType == BLConsts.MobilityTypes.eNomadic);
            // Each type gets its own item instances, in the order high, medium, slow and fixed, so
            // edits to one type's rows never touch the other's.
            List<MobilityItem> mobList = new List<MobilityItem> { new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eHighMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eMediumMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eSlowMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eFixed } };
            List<MobilityItem> nomList = new List<MobilityItem> { new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eHighMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eMediumMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eSlowMobility }, new MobilityItem(false) { LevelId = BLConsts.MobilityLevels.eFixed } };
            // Clearing first makes a regeneration replace both entries.
            _mobilityTypesList.Clear();
            _mobilityTypesList.Add(BLConsts.MobilityTypes.eMobile, mobList);
            _mobilityTypesList.Add(BLConsts.MobilityTypes.eNomadic, nomList);
            mobList.ForEach(item =>
            {
                item.Type = BLConsts.MobilityTypes.eMobile;
                var cpes = mobileCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);
                item.Count = cpes.Count();
                // A level's slot count is taken from its first matching CPE.
                item.LevelResourceDl = item.Count > 0 ? cpes.First().NumOfResources.DownLink : _minNumberOfTimeslots;
                item.ResourcesMinimum = _minNumberOfTimeslots;
                item.UpdateInitial(false);
            });
            nomList.ForEach(item =>
            {
                item.Type = BLConsts.MobilityTypes.eNomadic;
                var cpes = nomadicCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);
                item.Count = cpes.Count();
                item.LevelResourceDl = item.Count > 0 ? cpes.First().NumOfResources.DownLink : _minNumberOfTimeslots;
                item.ResourcesMinimum = _minNumberOfTimeslots;
                item.UpdateInitial(false);
            });
            // The selected index picks which type's list is shown; at -1 LevelsTable keeps its
            // previous value, and UpdateMaxValues still runs on it.
            if (_selectedIndex != -1)
            {
                LevelsTable = _mobilityTypesList[MobilityType[_selectedIndex]];
            }
            else
            {
                ErrorLogger.addToLog("ERROR - " + Name + "::MobilityBtsViewModel", "Mobility type selected index is -1", LogLevel.eError);
            }
            UpdateMaxValues();
        }

        /// <summary>
        /// Enqueus registration commands into the queue. Saves updated mobility per CPE.
        /// </summary>
        /// <param name="capturedName">CPE identity</param>
        /// <param name="item">Mobility settings: CPE count, mobility level, number of Tx timeslots</param>
        /// <param name="capturedAnt">Captured ant tx switch</param>
        protected override void EnqueueRegistrationCommands(String capturedName, MobilityItem item, int capturedAnt)
        {
            // Only the lambda is queued, and it reads item when it runs, so later edits to the
            // row's slots, type or level are what get sent.
            _setOrder.Enqueue(() => { RegisterItem(new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.eChangeMobilityProperties,
                AntTxMode = capturedAnt,
                NumOfTS = item.LevelResourceDl,
                Name = capturedName,
                Location = "Location",
                GeoLocation = "0,0",
                MobilityType = item.Type,
                MobilityLevel = item.LevelId,
                Parameter = 1 //start reg
            }); });
        }
    }
}
