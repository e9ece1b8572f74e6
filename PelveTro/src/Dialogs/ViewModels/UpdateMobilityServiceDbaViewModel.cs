/*
 * Dialog view model that edits service settings shared by every CPE of the same mobility type and
 * level, extending the base dialog with uplink timeslots beside downlink ones. InitFields derives
 * the downlink and uplink slot ceilings from the BTS free resources and seeds the editable values
 * from the device; IsDirty compares them back against the device. SetDirtyValues asks for
 * confirmation, queues antenna-mode and rate attributes for all matching CPE ids, sends them in
 * one request, and applies changed timeslot counts only after that request succeeds. A finishing
 * callback either resyncs the updated units or closes the dialog.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("UpdateMobilityServiceView")]
    class UpdateMobilityServiceDbaViewModel : UpdateMobilityServiceViewModel
    {
        private int _availableNumOfTimeSlotsUL;

        private int _requiredLevelTimeSlotsUL;

        private int _maxLevelTimeSlotsUL;

        internal override bool IsDirty
        {
            get
            {
                // Each check compares the edited value with the device's current one; the rate
                // counts only for a mobility device with a selected rate.
                if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink)
                {
                    return true;
                }

                if (RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink)
                {
                    return true;
                }

                if (AntennaMode != _device.Antenna.AntennaTxMode)
                {
                    return true;
                }

                if (IsMobilityDevice && SelectedRateItem != null && SelectedRateItem.RateIndex != _initialRateIndex)
                {
                    return true;
                }

                return false;
            }
        }

        public int RequiredLevelTimeSlotsUL
        {
            get
            {
                return _requiredLevelTimeSlotsUL;
            }

            set
            {
                _requiredLevelTimeSlotsUL = value;
                NotifyOfPropertyChange(() => RequiredLevelTimeSlotsUL);
            }
        }
        public int MaxLevelTimeSlotsUL
        {
            get
            {
                return _maxLevelTimeSlotsUL;
            }

            set
            {
                _maxLevelTimeSlotsUL = value;
                NotifyOfPropertyChange(() => MaxLevelTimeSlotsUL);
            }
        }

        public override bool DisplayRecommendations
        {
            get { return true; }
        }

        public string Recommendations
        {
            get { return GlobalResource.DbaAllocationRecommendationsMobility; }
        }

        public override string TimeSlotsDLText { get { return "Level Timeslots DL"; } }

        public UpdateMobilityServiceDbaViewModel(ICpeRemote device)
            : base(device)
        {
            // _maxNumberOfTimeslots caps both level ceilings computed in InitFields.
            _maxNumberOfTimeslots = _bts.MaxNumOfTimeSlots;
        }

        protected override void InitFields()
        {
            // Matching is by both mobility type and level, the same pair used to fetch cpeIds when
            // saving.
            var myTypeAndLevel = new Predicate<IMobilityDevice>(a => a.MobilityType == _device.MobilityType && a.MobilityLevel == _device.MobilityLevel);

            _availableNumOfTimeSlots = _sector.Bts.NumOfResources.DownLink;
            _availableNumOfTimeSlotsUL = _sector.Bts.NumOfResources.UpLink;
            _initialRateIndex = IsMobilityDevice ? _device.AirRate : 0;
            var wantedCpes = _sector.Cpes.Where(a => myTypeAndLevel.Invoke(a));
            // Rate tables are built from the channel bandwidth only when AcSupported is false;
            // with it, rate edits are also ignored when saving.
            if (!_bts.Support.AcSupported)
            {
                int bw = _sector.Bts.ChannelManager.ChannelBW;
                CreateRateTables(bw);
            }

            int numberOfCpesOfThisLevel = wantedCpes.Count();
            // Each ceiling splits the free slots plus those already held by the matching CPEs
            // evenly across them, using integer division, then caps the result at the BTS maximum.
            // For example, 10 free DL slots, 4 held per CPE and 3 CPEs give (10 + 12) / 3 = 7.
            MaxLevelTimeSlots = Math.Min(
                _maxNumberOfTimeslots, (_availableNumOfTimeSlots + _device.NumOfResources.DownLink * numberOfCpesOfThisLevel) / numberOfCpesOfThisLevel);
            MaxLevelTimeSlotsUL = Math.Min(
                _maxNumberOfTimeslots, (_availableNumOfTimeSlotsUL + _device.NumOfResources.UpLink * numberOfCpesOfThisLevel) / numberOfCpesOfThisLevel);

            MinLevelTimeSlots = 1;
            AntennaMode = _device.Antenna.AntennaTxMode;
            RequiredLevelTimeSlots = _device.NumOfResources.DownLink;
            RequiredLevelTimeSlotsUL = _device.NumOfResources.UpLink;
            // ConfigMismatchOccured is raised so the view re-reads it after the fields are seeded.
            NotifyOfPropertyChange(() => ConfigMismatchOccured);
        }

        protected override void SetDirtyValues()
        {
            bool update = false;
            var resync = false;
            // Changes are applied to every CPE of this type and level, not only the device shown.
            var cpeIds = _sector.GetMobilityCpeIds(_device.MobilityType, _device.MobilityLevel);
            // SelectedRateItem may be null, so it is checked as in IsDirty.
            var rateChanged = SelectedRateItem != null && SelectedRateItem.RateIndex != _initialRateIndex;

            // Without AcSupported, a rate change also triggers the confirmation and is passed to
            // WarningMessageRequest; with it, only mode and timeslot changes do. Declining returns
            // with nothing sent and IsBusy unchanged.
            if (!_bts.Support.AcSupported)
            {
                if ((AntennaMode != _device.Antenna.AntennaTxMode
                    || RequiredLevelTimeSlots != _device.NumOfResources.DownLink
                    || RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink
                    || rateChanged)
                    && !WarningMessageRequest(rateChanged))
                {
                    return;
                }
            }
            else
            {
                if ((AntennaMode != _device.Antenna.AntennaTxMode
                    || RequiredLevelTimeSlots != _device.NumOfResources.DownLink
                    || RequiredLevelTimeSlotsUL !=_device.NumOfResources.UpLink)
                    && !WarningMessageRequest(false))
                {
                    return;
                }
            }

            IsBusy = true;
            if (AntennaMode != _device.Antenna.AntennaTxMode)
            {
                // When the antenna mode changes on a mobility device, the desired rate index is
                // first queued as 0 for the same ids.
                if (IsMobilityDevice)
                {
                    _bts.SetAttributeData(MibAttributes.CpeDesiredRateIndex, 0, cpeIds);
                }
                _bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)AntennaMode, cpeIds);
                update = true;
                resync = true;
            }

            if (!_bts.Support.AcSupported && rateChanged)
            {
                _bts.SetAttributeData(MibAttributes.CpeDesiredRateIndex, SelectedRateItem.RateIndex, cpeIds);
                update = true;
                resync = true;
            }

            // With resync set, closing is left to ResyncUpdatedHsus; otherwise the busy flag is
            // cleared and the dialog closes.
            Action finishedActionCallback = () =>
                {
                    if (resync)
                    {
                        ResyncUpdatedHsus();
                        return;
                    }

                    IsBusy = false;
                    TryClose();
                };

            if (update)
            {
                // One request carries the queued antenna-mode and rate attributes; a null result
                // or an error ends the operation with a message and closes the dialog.
                _bts.SetDataRequest(
                    BLConsts.eMPBLInterrupts.BtsCpeDesiredRateIndexSet,
                    result =>
                    {
                        if (result == null || result.Error != null)
                        {
                            IsBusy = false;
                            MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                            TryClose();
                            return;
                        }

                        //Safe update must occur after selector change, if less DL TS were given, cannot update them
                        if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink || RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink)
                        {
                            // Only the directions that changed are sent; for example, DL 4 to 6
                            // with UL unchanged yields just CpeNumberOfTs = 6.
                            var conditionValues = new Dictionary<string, int>();
                            if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink)
                            {
                                conditionValues.Add(MibAttributes.CpeNumberOfTs, RequiredLevelTimeSlots);
                            }

                            if (RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink)
                            {
                                conditionValues.Add(MibAttributes.CpeNumberOfTsUp, RequiredLevelTimeSlotsUL);
                            }
                            SetTimeSlots(cpeIds, conditionValues, finishedActionCallback);
                        }
                        else
                        {
                            finishedActionCallback();
                        }
                    });
            }
            else
            {
                // With no antenna or rate change, only timeslots are sent, and resync stays false,
                // so the callback simply closes the dialog.
                if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink || RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink)
                {
                    var conditionValues = new Dictionary<string, int>();
                    if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink)
                    {
                        conditionValues.Add(MibAttributes.CpeNumberOfTs, RequiredLevelTimeSlots);
                    }

                    if (RequiredLevelTimeSlotsUL != _device.NumOfResources.UpLink)
                    {
                        conditionValues.Add(MibAttributes.CpeNumberOfTsUp, RequiredLevelTimeSlotsUL);
                    }
                    SetTimeSlots(cpeIds, conditionValues, finishedActionCallback);
                }
            }
        }
    }
}
