/*
 * Lets the user choose how many new mobile CPEs to create at each mobility level and then creates
 * them on the BTS. Each mobility type has its own list of levels, and the selected type's list is
 * exposed as LevelsTable. Registration first checks the link limit, then queues one create command
 * per requested CPE and sends only the first. SetCallback sends each next command one second after
 * the previous one succeeds, and drops the rest of the queue on failure. When the queue is empty
 * it waits seven seconds, resets the requests, sends mobility settings and rebuilds the tables on
 * the UI thread. The DBA subclass tracks separate downlink and uplink resource budgets to compute
 * per-level maximums.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Shared base that owns the type-to-levels map and the command queue; subclasses build the
    /// tables, decide when registration is enabled, queue the create commands and compute the
    /// maximums.
    /// </summary>
    public abstract class MobilityLevelsTableBase : Model
    {
        /// <summary>
        /// GetFreeNameIndex appends a number to this prefix, for example "Name_1".
        /// </summary>
        private const string MOBILE_NAME_PREFIX = "Name_";
        /// <summary>
        /// Filled by RegisterMobile with one action per CPE to create; SetCallback dequeues the
        /// next action after each successful reply and clears the queue on a failure.
        /// </summary>
        protected readonly Queue<Action> _setOrder;
        /// <summary>
        /// -1 means no type is selected; both the SelectedIndex setter and GenerateMobilityTable
        /// check for it before indexing MobilityType.
        /// </summary>
        protected int _selectedIndex;
        protected readonly ISector _sector;
        /// <summary>
        /// CPE ids of the selected type, taken when a registration starts and passed to
        /// UpdateMobilitySettings; assigned only if at least one such CPE exists.
        /// </summary>
        private IList<int> _registeredIds;
        /// <summary>
        /// Names already handed out by GetFreeNameIndex, so queued CPEs that are not yet in the
        /// sector still get distinct names.
        /// </summary>
        private readonly List<string> _occupiedCpesNamesList;
        protected ObservableCollection<MobilityTypes> _mobilityTypes;
        protected List<MobilityItem> _levelsTable;
        /// <summary>
        /// LevelsTable refers to one of these lists itself, not a copy, so edits made through the
        /// table change the dictionary entries that registration reads.
        /// </summary>
        protected Dictionary<MobilityTypes, List<MobilityItem>> _mobilityTypesList;
        protected IRuntimeSettings _settings;
        private IConfigurationPagesService _configurationPagesService;
        protected abstract void GenerateMobilityTable();
        protected abstract bool RegistrationEnabled();
        protected abstract void EnqueueRegistrationCommands(string capturedName, MobilityItem item, int capturedAnt);
        protected abstract void UpdateMaxValues();

        public IBtsSector Model { get; set; }

        public bool ConfigEnabled
        {
            // Configuration is disabled while the BTS reports the Alarm status.
            get { return !(_sector.Bts.Status == eBtsStates.Alarm); }
        }

        public int SelectedIndex
        {
            get
            {
                return _selectedIndex;
            }
            set
            {
                // With a valid index, LevelsTable switches to that type's list; with -1,
                // UpdateMaxValues still runs against the previous table.
                _selectedIndex = value;
                if (_selectedIndex != -1)
                {
                    LevelsTable = _mobilityTypesList[MobilityType[_selectedIndex]];
                }

                UpdateMaxValues();

                NotifyOfPropertyChange(() => LevelsTable);
                NotifyOfPropertyChange(() => SelectedIndex);
                // The pages service is notified only when its page data helper is a
                // BtsPageDataHelper.
                if (_selectedIndex!=-1 && _configurationPagesService.PageDataHelper is BtsPageDataHelper)
                {
                    ((BtsPageDataHelper)_configurationPagesService.PageDataHelper).SelectedMobilityType = MobilityType[_selectedIndex];
                    _configurationPagesService.MobilityTypeChanged(MobilityType[_selectedIndex]);
                }
            }
        }

        public int Number { get; set; }

        public ObservableCollection<MobilityTypes> MobilityType
        {
            get { return _mobilityTypes; }
            set
            {
                _mobilityTypes = value;
                NotifyOfPropertyChange(() => MobilityType);
            }
        }

        /// <summary>
        /// Toggles the busy indicator; it is invoked without a null check during registration, so
        /// it must be assigned before RegisterMobile runs.
        /// </summary>
        internal Action<bool> SetBusyWaitVal { get; set; }

        public ICommand RegisterMobileCommand
        {
            get
            {
                // A new command is built on each get, with RegistrationEnabled as its can-execute
                // test.
                return ActionCommand.When(RegistrationEnabled).Do(() => RegisterMobile());
            }
        }

        public ICommand UpdateMaxValuesCommand
        {
            get { return ActionCommand.Do(() => UpdateMaxValues()); }
        }

        public List<MobilityItem> LevelsTable
        {
            get
            {
                return _levelsTable;
            }
            set
            {
                _levelsTable = value;
                NotifyOfPropertyChange(() => LevelsTable);
            }
        }

        #region Constructors

        /// <summary>
        /// The device must be an IBtsSector, or the cast throws InvalidCastException; commands are
        /// sent to Model, while CPE lists and BTS status come from the data access sector.
        /// </summary>
        protected MobilityLevelsTableBase(IDevice device)
        {
            Model = (IBtsSector)device;

            _mobilityTypesList = new Dictionary<MobilityTypes, List<MobilityItem>>();
            _mobilityTypes = new ObservableCollection<MobilityTypes>();
            _setOrder = new Queue<Action>();
            _sector = IoC.Get<IDataAccess>().Sector;
            _settings = IoC.Get<IRuntimeSettings>();
            _occupiedCpesNamesList = new List<string>();

            _configurationPagesService =
                IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service
                    <IConfigurationPagesService>();
        }
        #endregion

        /// <summary>
        /// Handles the reply to each create command and drives the rest of the registration.
        /// </summary>
        private void SetCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // A null or failed reply drops every pending command, shows the failure message and
            // clears the busy state on the UI thread; CPEs already created are left in place.
            if (e == null || e.Error != null)
            {
                _setOrder.Clear();

                Dispatch.OnUiThread(() =>
                                    {
                                        MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.genMsg_SET_FAILED,
                                                                     "Registration",
                                                                     MessageBoxButton.OK,
                                                                     MessageBoxImage.Asterisk);
                                        SetBusyWaitVal(false);
                                    });
                return;
            }

            // The one-second timer fires once, because its handler stops and disposes it, and the
            // handler runs on a thread-pool thread, not the UI thread.
            if (_setOrder.Count > 0)
            {
                var timer = new System.Timers.Timer(1000);
                timer.Elapsed += (obj, eh) =>
                {
                    _setOrder.Dequeue().Invoke();
                    timer.Stop();
                    timer.Dispose();
                };
                timer.Start();
            }
            else
            {
                // The queue is drained, so after seven seconds the requested levels are collected,
                // the requests are reset and the settings are sent.
                var timer = new System.Timers.Timer(7000);
                timer.Elapsed += (obj, eh) =>
                {
                    // start checking if all mustitude and nomadic CPEs were registered well
                    List<MobilityLevels> levelIdList = new List<MobilityLevels>();
                    foreach (MobilityTypes key in _mobilityTypesList.Keys)
                    {
                        // Only dirty levels that already had CPEs when the table was last built
                        // are included, so a level with Count 0 and three requested CPEs adds no
                        // id.
                        levelIdList.AddRange(
                            _mobilityTypesList[key].Where(item => item.IsDirty && item.Count > 0).Select(a => a.LevelId));
                    }

                    foreach (MobilityTypes key in _mobilityTypesList.Keys)
                    {
                        _mobilityTypesList[key].ForEach(item =>
                        {
                            // Requests are zeroed before UpdateMaxValues so the maximums no longer
                            // include pending CPEs.
                            item.DesiredCount = 0;
                            item.UpdateInitial(false);
                        });
                    }

                    UpdateMaxValues();

                    timer.Stop();
                    timer.Dispose();

                    // send command to BTS
                    if (levelIdList.Any())
                    {
                        // Uses the selected mobility type for the ids collected from every type;
                        // the BTS reply triggers RegistrationFinished.
                        _sector.UpdateMobilitySettings(MobilityType[_selectedIndex], levelIdList, _registeredIds,
                                                       a => RegistrationFinished());
                    }
                    else
                    {
                        RegistrationFinished();
                    }
                };
                timer.Start();
            }
        }

        /// <summary>
        /// On the UI thread, clears the busy state and rebuilds the tables from the current sector;
        /// the pages service is told only when Vehicular is selected.
        /// </summary>
        private void RegistrationFinished()
        {
            Dispatch.OnUiThread(() =>
                                {
                                    SetBusyWaitVal(false);
                                    GenerateMobilityTable();
                                    if (MobilityType[_selectedIndex]==MobilityTypes.Vehicular)
                                    {
                                        _configurationPagesService.MobilityRegistrationFinished();
                                    }
                                });

        }

        /// <summary>
        /// Writes the command text into the service command attribute first, then issues the
        /// extended service command request that carries the reply callback.
        /// </summary>
        private void SetOperation(IBts bts, ResultCallback<IUIResponse> callback, CpeOperationCmd cpeOperationCmd)
        {
            bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
            bts.SetDataRequest(eMPBLInterrupts.ServiceCommandExtended, callback);
        }

        /// <summary>
        /// Counts up from nameIndex, with a negative start reset to 1 and 0 allowed, until the name
        /// is neither a sector CPE name nor already handed out. Example: if the sector has Name_1
        /// and Name_2 and Name_3 was handed out, it returns Name_4 and records it.
        /// </summary>
        private string GetFreeNameIndex(int nameIndex = 1)
        {
            if (nameIndex < 0)
            {
                nameIndex = 1;
            }

            var remoteCpeNamesList = _sector.Cpes.Select(a => a.Name).ToList();
            // Null names are skipped, and string.Equals compares ordinally, so case matters.
            Func<List<string>, string, bool> naIsUsed =
                (list, str) => list.Any(a => a != null && a.Equals(str));

            string name;
            //searching for a free %index%
            do
            {
                name = MOBILE_NAME_PREFIX + nameIndex;
                nameIndex++;
            } while (naIsUsed(remoteCpeNamesList, name) || naIsUsed(_occupiedCpesNamesList, name));
            _occupiedCpesNamesList.Add(name);
            return name;
        }

        protected void RegisterItem(CpeOperationCmd cmd)
        {
            SetOperation(Model, SetCallback, cmd);
        }

        /// <summary>
        /// Checks capacity, queues one command per requested CPE across all types, then sends the
        /// first command.
        /// </summary>
        private void RegisterMobile()
        {
            var totalDesiredCount = 0;
            // Adds up the positive requests of every mobility type, not only the selected one.
            _mobilityTypesList.Values.ForEach(levels => levels.Where(level => level.DesiredCount > 0)
                .Select(level => level.DesiredCount).ForEach(number => totalDesiredCount += number));
            // Example: 10 active links plus 3 requested, with MaxNumOfLinks 12, shows the limit
            // message and queues nothing.
            if (_sector.Cpes.Count(CheckLinkState) + totalDesiredCount > Model.MaxNumOfLinks)
            {
                MessageBoxViewModel.Show(WmuxCommonCS.GlobalResource.registrationOverLimitation,
                                             "Registration", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }
            // Matches existing CPEs that have the same mobility type and level as the item.
            Func<IMobilityDevice, MobilityItem, bool> myTypeAndLevel =
                (a, b) => a.MobilityType == b.Type && a.MobilityLevel == b.LevelId;

            var cpeSector = _sector.Cpes;
            _mobilityTypesList.Values.ForEach(levels => levels.ForEach(
                                                                       item =>
                                                                       {
                                                                           if (item.IsDirty)
                                                                           {
                                                                               // New CPEs copy the antenna transmit mode of the
                                                                               // first existing CPE with the same type and level,
                                                                               // or use Omni if there is none.
                                                                               eAntennaTxMode id =
                                                                                   cpeSector.Any(
                                                                                       a =>
                                                                                       myTypeAndLevel(a, item))
                                                                                       ? cpeSector.First(
                                                                                           a =>
                                                                                           myTypeAndLevel(a, item))
                                                                                             .Antenna.AntennaTxMode
                                                                                       : eAntennaTxMode.Omni;

                                                                               for (var idx = 0;
                                                                                    idx < item.DesiredCount;
                                                                                    idx++)
                                                                               {
                                                                                   // Each CPE gets its own name when it is queued, and
                                                                                   // the queued action keeps that name and the antenna
                                                                                   // value.
                                                                                   var name = GetFreeNameIndex();
                                                                                   var argAnt = (int)id;

                                                                                   EnqueueRegistrationCommands(name, item, argAnt);
                                                                               }
                                                                           }
                                                                       }));

            // Nothing happens if no item was dirty; otherwise the busy state is set, ids are
            // captured, and only the first command is sent here.
            if (_setOrder.Count > 0)
            {
                SetBusyWaitVal(true);
                if (cpeSector.Where(cpe => cpe.MobilityType == MobilityType[_selectedIndex]).Select(
                    a => a.CpeId).Any())
                {
                    _registeredIds = cpeSector.Where(cpe => cpe.MobilityType == MobilityType[_selectedIndex])
                        .Select(a => a.CpeId).ToList();
                }
                _setOrder.Dequeue().Invoke();
            }
        }

        /// <summary>
        /// Decides whether a CPE counts toward the link limit: with dynamic bandwidth allocation,
        /// Alarm, Created and Offline are excluded; otherwise only Alarm and Created are.
        /// </summary>
        private bool CheckLinkState(ICpeRemote cpe)
        {
            if (Model.Support.DynamicBandwidthAllocation)
                return cpe.LinkState != eCpeStates.Alarm && cpe.LinkState != eCpeStates.Created &&
                       !(cpe.LinkState == eCpeStates.Offline);

                    return cpe.LinkState != eCpeStates.Alarm && !(cpe.LinkState == eCpeStates.Created);
        }

        /// <summary>
        /// Call this before use: it rebuilds the type list, builds the tables and selects the first
        /// type.
        /// </summary>
        internal void Init()
        {
            // populate MobilityType with default values
            MobilityType.Clear();
            // Vehicular is listed only when the product enables mobility, so Professional sits at
            // index 0 or 1.
            if (Model.Product.IsMobilityEnabled)
            {
                MobilityType.Add(MobilityTypes.Vehicular);
            }
            MobilityType.Add(MobilityTypes.Professional);

            // The tables are built before the selection is set; on the first call _selectedIndex
            // still holds its default of 0, so index 0 is used.
            GenerateMobilityTable();

            SelectedIndex = 0;
        }
    }

    /// <summary>
    /// Adds the downlink timeslot budget and its bound range for products before Gen4.
    /// </summary>
    public abstract class MobilityLevelsTableBeforeGen4Base : MobilityLevelsTableBase
    {
        protected int _availableNumOfTimeSlots;
        private int _remainingTimeSlots;
        protected int _maxNumberOfTimeslots;
        protected int _minNumberOfTimeslots;

        public int RemainingTimeSlots
        {
            get
            {
                return _remainingTimeSlots;
            }
            set
            {
                _remainingTimeSlots = value;
                NotifyOfPropertyChange(() => RemainingTimeSlots);
            }
        }

        protected MobilityLevelsTableBeforeGen4Base(IDevice device):base(device)
        {
        }
    }

    /// <summary>
    /// DBA variant that budgets downlink and uplink resources separately for each level.
    /// </summary>
    public class MobilityLevelsTableBtsDbaViewModel : MobilityLevelsTableBeforeGen4Base
    {
        private int _remainingTimeSlotsUL;
        protected int _availableNumOfTimeSlotsUL; 

        public int RemainingTimeSlotsUL
        {
            get
            {
                return _remainingTimeSlotsUL;
            }
            set
            {
                _remainingTimeSlotsUL = value;
                NotifyOfPropertyChange(() => RemainingTimeSlotsUL);
            }
        }

        protected override bool RegistrationEnabled()
        {
            // Enabled only when both budgets are positive, a table exists, some level has a
            // request and the user is not Support.
            if (_availableNumOfTimeSlots > 0 && _availableNumOfTimeSlotsUL > 0 && LevelsTable != null)
            {
                if (LevelsTable.Any(a => a.DesiredCount > 0))
                {
                    return !(_settings.UserType == eUserType.Support);
                }
            }
            return false;
        }

        public MobilityLevelsTableBtsDbaViewModel(IDevice device):base(device)
        {
            // The per-CPE cap comes from the model, and every level's minimum is 1.
            _maxNumberOfTimeslots = Model.MaxNumOfTimeSlots;
            _minNumberOfTimeslots = 1;
        }

        /// <summary>
        /// Both budgets are reloaded from the model on each call, and only the current LevelsTable
        /// counts as occupied. Example: 20 downlink, with 2 requested at 3 and 1 requested at 4,
        /// leaves 10 remaining.
        /// </summary>
        protected override void UpdateMaxValues()
        {
            int occupied = 0;
            int occupiedUL = 0;

            _availableNumOfTimeSlots = Model.NumOfResources.DownLink;
            _availableNumOfTimeSlotsUL = Model.NumOfResources.UpLink;

            LevelsTable.ForEach(a =>
            {
                occupied += (a.DesiredCount) * (a.LevelResourceDl);
                occupiedUL += (a.DesiredCount) * (a.LevelResourceUl);

            });

            RemainingTimeSlots = _availableNumOfTimeSlots - occupied;
            RemainingTimeSlotsUL = _availableNumOfTimeSlotsUL - occupiedUL;

            LevelsTable.ForEach(a =>
            {
                // A zero request divides as 1, which avoids dividing by zero.
                var divisor = a.DesiredCount == 0 ? 1 : a.DesiredCount;

                // Adds a rounded-up share of what is left to the level's own size, capped by the
                // per-CPE limit. Example: remaining 10, size 3 and 2 requested gives 3 + (10 + 2)
                // / 6 = 5.
                a.ResourcesMaximumDl =
                    Math.Min(_maxNumberOfTimeslots, a.LevelResourceDl + (RemainingTimeSlots + a.LevelResourceDl - 1) / (a.LevelResourceDl * divisor));
                a.ResourcesMaximumUl =
                    Math.Min(_maxNumberOfTimeslots, a.LevelResourceUl + (RemainingTimeSlotsUL + a.LevelResourceUl - 1) / (a.LevelResourceUl * divisor));

                // Allows the current request plus as many more CPEs as both budgets can hold.
                // Example: downlink 10 / 3 = 3 and uplink 4 / 2 = 2 allow two more.
                a.DesiredMaximum = a.DesiredCount + Math.Min(RemainingTimeSlots / a.LevelResourceDl, RemainingTimeSlotsUL / a.LevelResourceUl);

            });
        }

        /// <summary>
        /// Rebuilds four level items per type from the sector CPEs; the items are new objects, so
        /// earlier requests are lost.
        /// </summary>
        protected override void GenerateMobilityTable()
        {
            _availableNumOfTimeSlots = Model.NumOfResources.DownLink;
            _availableNumOfTimeSlotsUL = Model.NumOfResources.UpLink;

            var mobileCpes = _sector.Cpes.Where(a => a.MobilityType == MobilityTypes.Vehicular);
            var nomadicCpes = _sector.Cpes.Where(a => a.MobilityType == MobilityTypes.Professional);

            var mobilityLevels = new List<MobilityItem>
                                            {
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level1},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level2},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level3},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level4}
                                            };
            var nomadicLevels = new List<MobilityItem>
                                            {
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level1},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level2},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level3},
                                                new MobilityItem(false) {LevelId = MobilityLevels.Level4}
                                            };

            // The dictionary now holds new lists, so LevelsTable is reassigned below to avoid
            // keeping a stale list.
            _mobilityTypesList.Clear();
            _mobilityTypesList.Add(MobilityTypes.Vehicular, mobilityLevels);
            _mobilityTypesList.Add(MobilityTypes.Professional, nomadicLevels);

            mobilityLevels.ForEach(item =>
            {
                item.Type = MobilityTypes.Vehicular;
                var mobilityItems = mobileCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);
                item.Count = mobilityItems.Count();
                // A level takes its resource sizes from its first existing CPE, or uses the
                // minimum of 1 if it has none.
                item.LevelResourceDl = item.Count > 0 ? mobilityItems.First().NumOfResources.DownLink : _minNumberOfTimeslots;
                item.LevelResourceUl = item.Count > 0 ? mobilityItems.First().NumOfResources.UpLink : _minNumberOfTimeslots;
                item.ResourcesMinimum = _minNumberOfTimeslots;

                item.UpdateInitial(false);
            });
            nomadicLevels.ForEach(item =>
            {
                item.Type = MobilityTypes.Professional;
                var nomadicItems = nomadicCpes.Where(cpe => cpe.MobilityLevel == item.LevelId);
                item.Count = nomadicItems.Count();
                item.LevelResourceDl = item.Count > 0 ? nomadicItems.First().NumOfResources.DownLink : _minNumberOfTimeslots;
                item.LevelResourceUl = item.Count > 0 ? nomadicItems.First().NumOfResources.UpLink : _minNumberOfTimeslots;
                item.ResourcesMinimum = _minNumberOfTimeslots;

                item.UpdateInitial(false);
            });

            // With no selection the table is not replaced and an error is logged, but the maximums
            // are still recomputed.
            if (_selectedIndex != -1)
            {
                LevelsTable = _mobilityTypesList[MobilityType[_selectedIndex]];
            }
            else
            {
                ErrorLogger.AddToLog("ERROR - {0}::MobilityBtsViewModel. Mobility type selected index is -1",
                                     Name);
            }
            UpdateMaxValues();
        }

        /// <summary>
        /// The level's resource sizes, type and level id are read from the item when the action
        /// runs, while the name and antenna value are fixed when it is queued.
        /// </summary>
        protected override void EnqueueRegistrationCommands(string capturedName, MobilityItem item, int capturedAnt)
        {
            _setOrder.Enqueue(() =>
            {
                RegisterItem(new CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.CreateCpe,
                    AntTxMode = capturedAnt,
                    NumOfTS = item.LevelResourceDl,
                    NumOfTSUL = item.LevelResourceUl,
                    Name = capturedName,
                    Location = "Location",
                    GeoLocation = "0,0",
                    MobilityType = item.Type,
                    MobilityLevel = item.LevelId,
                    Parameter = 1
                });
            });
        }
    }
}
