/*
 * Builds and maintains the mobility levels table for a base station. For each of the two mobility
 * types, mobile and nomadic, it creates four level rows and fills each row's CPE count, downlink
 * and uplink resources and delay sensitivity from the sector's CPEs, then shows the list for the
 * selected type. UpdateMaxValues subtracts the resources the desired counts would occupy from what
 * the model offers and derives per-row upper bounds from what remains. Registration is allowed
 * only while resources are available, some row has a desired count and the user is not an
 * operator. Each registration is queued as a deferred register command.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System.Collections.Generic;
    using System.Linq;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    public class MobilityLevelsTableBtsGen4ViewModel : MobilityLevelsTableBase
    {
        /// <summary>
        /// Available resources minus the sum of DesiredCount times the level's resource over all
        /// rows, recomputed in UpdateMaxValues; the value goes negative when the desired counts ask
        /// for more than is available.
        /// </summary>
        private int _remainingResourcesUl;
        private int _remainingResourcesDl;

        /// <summary>
        /// Snapshots of the AvailableResources properties, refreshed at the start of
        /// GenerateMobilityTable and UpdateMaxValues; RegistrationEnabled reads these snapshots
        /// rather than the live properties.
        /// </summary>
        private int _availableResourcesUl;
        private int _availableResourcesDl;

        /// <summary>
        /// The maximum caps every row's ResourcesMaximumDl and ResourcesMaximumUl; the minimum
        /// becomes each row's ResourcesMinimum and the per-level resource of a row with no matching
        /// CPE.
        /// </summary>
        private int _maxNumberOfResources;
        private int _minNumberOfResources;

        public int RemainingResourcesUl
        {
            get
            {
                return _remainingResourcesUl;
            }

            set
            {
                _remainingResourcesUl = value;
                NotifyOfPropertyChange(() => RemainingResourcesUl);
            }
        }

        public int RemainingResourcesDl
        {
            get
            {
                return _remainingResourcesDl;
            }

            set
            {
                _remainingResourcesDl = value;
                NotifyOfPropertyChange(() => RemainingResourcesDl);
            }
        }

        public List<string> DelaySensitivities { get; private set; }

        /// <summary>
        /// Zero when the model's BeRatio downlink percentage is 100 or more, otherwise the DownLink
        /// count of the model's resources, reached through a cast of Model to IBts.
        /// </summary>
        private int AvailableResourcesDl
        {
            get
            {
                if (Model.BeRatio.DownlinkPercentage >= 100)
                {
                    return 0;
                }

                return ((IBts)Model).NumOfResources.DownLink;
            }
        }

        /// <summary>
        /// Returns zero under the same downlink-percentage condition as AvailableResourcesDl;
        /// otherwise the UpLink count of the model's resources.
        /// </summary>
        private int AvailableResourcesUl
        {
            get
            {
                if (Model.BeRatio.DownlinkPercentage >= 100)
                {
                    return 0;
                }

                return ((IBts)Model).NumOfResources.UpLink;
            }
        }

        /// <summary>
        /// All of these must hold: both cached available totals are above zero, a table is present
        /// with at least one row whose DesiredCount is positive, and the user type is not Operator.
        /// </summary>
        protected override bool RegistrationEnabled()
        {
            return _availableResourcesUl > 0 &&
                   _availableResourcesDl > 0 &&
                   LevelsTable != null &&
                   LevelsTable.Any(a => a.DesiredCount > 0) &&
                   _settings.UserType != GlobalConsts.eUserType.Operator;
        }

        public MobilityLevelsTableBtsGen4ViewModel(IDevice device) : base(device)
        {
            _maxNumberOfResources = 1000;
            _minNumberOfResources = 10;
            DelaySensitivities = new List<string>
                              {
                                  "Sensitive",
                                  "Insensitive"
                              };
        }

        /// <summary>
        /// Update the MAX resources
        /// </summary>
        protected override void UpdateMaxValues()
        {
            int occupied = 0;
            int occupiedUL = 0;

            _availableResourcesDl = AvailableResourcesDl;
            _availableResourcesUl = AvailableResourcesUl;

            ////Calculate remaining resources DL/UL
            LevelsTable.ForEach(a =>
                {
                    occupied += a.DesiredCount * a.LevelResourceDl;
                    occupiedUL += a.DesiredCount * a.LevelResourceUl;
                });

            // Example: 100 downlink resources available and one row with DesiredCount 2 and
            // LevelResourceDl 10 give occupied 20 and RemainingResourcesDl 80.
            RemainingResourcesDl = _availableResourcesDl - occupied;
            RemainingResourcesUl = _availableResourcesUl - occupiedUL;

            ////Fill Max resources of each level
            LevelsTable.ForEach(a =>
                                {
                                    // A row with no desired count is treated as 1 so the divisor
                                    // below is not zero and the row's bounds reflect adding a
                                    // single CPE.
                                    int desiredCount = a.DesiredCount == 0 ? 1 : a.DesiredCount;

                                    // Integer arithmetic: the row's own resource plus ten times
                                    // how many multiples of (resource times desired count) fit in
                                    // (remaining plus one level's resource minus 5), capped at
                                    // 1000. With remaining 80 and resource 10, DesiredCount 2
                                    // gives 10 + (85 / 20 = 4) * 10 = 50, and DesiredCount 0 gives
                                    // 10 + (85 / 10 = 8) * 10 = 90.
                                    a.ResourcesMaximumDl = System.Math.Min(_maxNumberOfResources,
                                                                           a.LevelResourceDl +
                                                                           (((RemainingResourcesDl + a.LevelResourceDl) - 5) / (a.LevelResourceDl * desiredCount) *
                                                                            10));

                                    // Same formula for uplink, using RemainingResourcesUl and
                                    // LevelResourceUl.
                                    a.ResourcesMaximumUl = System.Math.Min(_maxNumberOfResources,
                                                                           a.LevelResourceUl +
                                                                           (((RemainingResourcesUl + a.LevelResourceUl) - 5) / (a.LevelResourceUl * desiredCount) *
                                                                            10));

                                    // The current desired count plus how many more CPEs of this
                                    // level fit in both directions; with 80 downlink and 30 uplink
                                    // remaining and resources of 10 each, a row with DesiredCount
                                    // 2 gets 2 + min(8, 3) = 5.
                                    a.DesiredMaximum = a.DesiredCount + System.Math.Min(RemainingResourcesDl / a.LevelResourceDl, RemainingResourcesUl / a.LevelResourceUl);
                                });
        }

        /// <summary>
        /// Updates the table of levels
        /// </summary>
        protected override void GenerateMobilityTable()
        {
            // Refreshes the cached totals before the table is rebuilt.
            _availableResourcesDl = AvailableResourcesDl;
            _availableResourcesUl = AvailableResourcesUl;

            // Get all remote cpes ongoing
            var mobileCpes = _sector.Cpes.Where(a => a.MobilityType == BLConsts.MobilityTypes.Mobile);
            // Where is deferred, so each Count and First call below enumerates the sector's CPEs
            // again.
            var nomadicCpes = _sector.Cpes.Where(a => a.MobilityType == BLConsts.MobilityTypes.Nomadic);

            ////Init the Mobility Levels Data Structure
            var mobileLevels = new List<MobilityItem>
                                   {
                                       new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level1 },
                                       new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level2 },
                                       new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level3 },
                                       new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level4 }
                                   };

            var nomadicLevels = new List<MobilityItem>
                                    {
                                        new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level1 },
                                        new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level2 },
                                        new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level3 },
                                        new MobilityItem(true) { LevelId = BLConsts.MobilityLevels.Level4 }
                                    };

            // The map is emptied and refilled on each rebuild so it holds only the newly built
            // lists, which are the same objects the loops below fill.
            _mobilityTypesList.Clear();
            _mobilityTypesList.Add(BLConsts.MobilityTypes.Mobile, mobileLevels);
            _mobilityTypesList.Add(BLConsts.MobilityTypes.Nomadic, nomadicLevels);

            ////Mobile
            mobileLevels.ForEach(item =>
            {
                item.SupportHbs = ((IBts)Model).Support;
                item.Type = BLConsts.MobilityTypes.Mobile;
                var mobilepCpes = mobileCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);
                item.Count = mobilepCpes.Count();
                // Resources and delay sensitivity come from the first CPE at this level; a level
                // without CPEs gets the minimum of 10 resources in each direction and Insensitive.
                item.LevelResourceDl = item.Count > 0 ? mobilepCpes.First().NumOfResources.DownLink : _minNumberOfResources;
                item.LevelResourceUl = item.Count > 0 ? mobilepCpes.First().NumOfResources.UpLink : _minNumberOfResources;
                item.LevelDelaySensitivity = item.Count > 0 ? mobilepCpes.First().DelaySensitivity : BLConsts.HsuDelaySensitivities.Insensitive;

                item.ResourcesMinimum = _minNumberOfResources;
                item.UpdateInitial(true);
            });

            ////Nomadic
            nomadicLevels.ForEach(item =>
            {
                // Same filling as the mobile rows, against the nomadic CPEs.
                item.SupportHbs = ((IBts)Model).Support;
                item.Type = BLConsts.MobilityTypes.Nomadic;
                var nPCpes = nomadicCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);

                item.Count = nPCpes.Count();
                item.LevelResourceDl = item.Count > 0 ? nPCpes.First().NumOfResources.DownLink : _minNumberOfResources;
                item.LevelResourceUl = item.Count > 0 ? nPCpes.First().NumOfResources.UpLink : _minNumberOfResources;
                item.LevelDelaySensitivity = item.Count > 0 ? nPCpes.First().DelaySensitivity : BLConsts.HsuDelaySensitivities.Insensitive;

                item.ResourcesMinimum = _minNumberOfResources;
                item.UpdateInitial(true);
            });

            // When no mobility type is selected, the error is logged and LevelsTable keeps
            // whatever list it held before.
            if (_selectedIndex != -1)
            {
                LevelsTable = _mobilityTypesList[MobilityType[_selectedIndex]];
            }
            else
            {
                ErrorLogger.AddToLog("ERROR - {0}::MobilityBtsViewModel. Mobility type selected index is -1", Name);
            }

            // Recomputes remaining resources and row maximums for the table now shown.
            UpdateMaxValues();
        }

        /// <summary>
        /// Queues a register
        /// </summary>
        protected override void EnqueueRegistrationCommands(string capturedName, MobilityItem item, int capturedAnt)
        {
            // The lambda captures item, so its resources, type, level and delay sensitivity are
            // read when the queued action runs, not when it is enqueued; location, geolocation,
            // Parameter 1 and the data resource type are fixed values.
            _setOrder.Enqueue(() =>
                RegisterItem(new BLConsts.CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.RegisterCpe, 
                    AntTxMode = capturedAnt, 
                    ResourcesDl = item.LevelResourceDl, 
                    ResourcesUl = item.LevelResourceUl, 
                    Name = capturedName, 
                    Location = @"Location",
                    GeoLocation = @"0,0", 
                    MobilityType = item.Type, 
                    MobilityLevel = item.LevelId, 
                    Parameter = 1, 
                    HsuResourceType = BLConsts.HsuResourceTypes.DataResource, 
                    DelaySensitivity = item.LevelDelaySensitivity
                }));
        }
    }
}
