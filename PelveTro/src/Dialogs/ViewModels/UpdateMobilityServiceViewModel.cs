/*
 * Edits the downlink timeslot count, the antenna transmit mode and, for mobility devices on a BTS
 * without AC support, the desired air rate shared by every CPE at the device's mobility type and
 * level. On activation it subscribes to BTS state machine transitions, builds the rate tables and
 * seeds its properties from the device. Antenna mode is stored in DualAntennaModeSelection, whose
 * AntennaModeChanged event refills RateItems. Apply asks for confirmation, writes antenna and rate
 * attributes for the level's CPE ids, then sets timeslots one CPE at a time before optionally
 * resyncing accessible CPEs and closing. If the sector becomes inaccessible the dialog reports it
 * and closes.
 */
#region

using System;
using System.Collections.Extensions;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;
using MessageBox = System.Windows.MessageBox;

#endregion

namespace PelveTro.Dialogs.ViewModels
{
  /// <summary>
  /// Pairs the rate index written to the BTS with the text shown for it; index 0 is the adaptive
  /// entry.
  /// </summary>
  internal sealed class RateItem
  {
    public int RateIndex { get; set; }
    public string AirRate { get; set; }
  }

  internal class UpdateMobilityServiceViewModel : Screen
  {
    /// <summary>
    /// First entry of every rate list, and the baseline rate for devices that are not mobility
    /// devices.
    /// </summary>
    protected const int ADAPTIVE_RATE_INDEX = 0;
    private const string ADAPTIVE_RATE = "Adaptive";
    protected int _availableNumOfTimeSlots;
    private int _requiredLevelTimeSlots; // User selected timeslots
    private int _maxLevelTimeSlots;
    private int _minLevelTimeSlots;
    /// <summary>
    /// Rate index at open: the device's air rate for mobility devices, otherwise adaptive. IsDirty,
    /// SetDirtyValues and the rate selection compare against it.
    /// </summary>
    protected int _initialRateIndex;
    /// <summary>
    /// Upper cap for MaxLevelTimeSlots, derived from the BTS in the constructor.
    /// </summary>
    protected int _maxNumberOfTimeslots;
    private bool _isBusy;
    protected IBtsSector _bts;
    protected ICpeRemote _device;
    protected ISector _sector;
    private RateItem _selectedRateItem;
    private List<RateItem> _singleChain;
    private List<RateItem> _dualChain;
    /// <summary>
    /// Only ever holds the adaptive entry, since CreateRateTables adds no rates to it.
    /// </summary>
    private List<RateItem> _tripleChain;

    public DualAntennaModeSelectionViewModel DualAntennaModeSelection { get; private set; }

    public bool IsBusy
    {
      get { return _isBusy; }
      set
      {
        _isBusy = value;
        NotifyOfPropertyChange(() => IsBusy);
      }
    }

    /// <summary>
    /// Compares the edited timeslots, antenna mode and (for mobility devices) rate with the
    /// device's current values; ApplyCommand is enabled only while this is true.
    /// </summary>
    internal virtual bool IsDirty
    {
      get
      {
        if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink) return true;
        if (AntennaMode != _device.Antenna.AntennaTxMode) return true;

        if (IsMobilityDevice && SelectedRateItem != null && SelectedRateItem.RateIndex != _initialRateIndex) return true;

        return false;
      }
    }

    /// <summary>
    /// When the device is not accessible only the BTS antenna decides; otherwise a single antenna
    /// on either side makes the link single stream.
    /// </summary>
    public bool IsSingleStream
    {
      get
      {
        var btsAntennaIsSingle = _bts.Antenna.AntennaType == GlobalConsts.eAntennaType.single;
        return !_device.IsAccessible
          ? btsAntennaIsSingle
          : btsAntennaIsSingle || _device.Antenna.AntennaType == GlobalConsts.eAntennaType.single;
      }
    }

    /// <summary>
    /// Needs AC support and a triple antenna on the BTS, and also on the device when it is
    /// accessible.
    /// </summary>
    private bool IsTripleStream
    {
      get
      {
        if (!_bts.Support.AcSupported) return false;
        var btsAntennaIsTriple = _bts.Antenna.AntennaType == GlobalConsts.eAntennaType.triple;
        return !_device.IsAccessible
          ? btsAntennaIsTriple
          : btsAntennaIsTriple && _device.Antenna.AntennaType == GlobalConsts.eAntennaType.triple;
      }
    }

    public int MaxLevelTimeSlots
    {
      get { return _maxLevelTimeSlots; }
      set
      {
        _maxLevelTimeSlots = value;
        NotifyOfPropertyChange(() => MaxLevelTimeSlots);
      }
    }

    public int MinLevelTimeSlots
    {
      get { return _minLevelTimeSlots; }
      set
      {
        _minLevelTimeSlots = value;
        NotifyOfPropertyChange(() => MinLevelTimeSlots);
      }
    }

    public int RequiredLevelTimeSlots
    {
      get { return _requiredLevelTimeSlots; }
      set
      {
        _requiredLevelTimeSlots = value;
        NotifyOfPropertyChange(() => RequiredLevelTimeSlots);
      }
    }

    internal string LinkDisconnectedMsg
    {
      get { return GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine + GlobalResource.DialogWillBeClosed; }
    }

    /// <summary>
    /// The value lives in DualAntennaModeSelection; assigning the same value is ignored and raises
    /// no notification.
    /// </summary>
    public GlobalConsts.eAntennaTxMode AntennaMode
    {
      get { return DualAntennaModeSelection.AntennaMode; }
      set
      {
        if (DualAntennaModeSelection.AntennaMode == value) return;
        DualAntennaModeSelection.AntennaMode = value;
        NotifyOfPropertyChange(() => AntennaMode);
      }
    }

    public ICpe Device
    {
      get { return _device; }
    }

    public RateItem SelectedRateItem
    {
      get { return _selectedRateItem; }
      set
      {
        _selectedRateItem = value;
        NotifyOfPropertyChange(() => SelectedRateItem);
      }
    }

    public ObservableCollection<RateItem> RateItems { get; private set; }


    public virtual bool DisplayRecommendations
    {
      get { return false; }
    }

    public virtual string TimeSlotsDLText
    {
      get { return "Level Timeslots"; }
    }

    /// <summary>
    /// True when a single-stream link is set to a non-single antenna mode while a fixed
    /// (non-adaptive) rate was in use. It has no backing field, so InitFields raises its change
    /// notification by hand.
    /// </summary>
    public bool ConfigMismatchOccured
    {
      get
      {
        return IsSingleStream &&
          AntennaMode != GlobalConsts.eAntennaTxMode.SingleAntenna &&
          _initialRateIndex != ADAPTIVE_RATE_INDEX;
      }
    }

    public System.Windows.Media.Imaging.BitmapSource ImageToDisplay
    {
      get
      {
        return System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(System.Drawing.SystemIcons.Warning.Handle,
                                                                          System.Windows.Int32Rect.Empty,
                                                                          System.Windows.Media.Imaging.BitmapSizeOptions.
                                                                            FromEmptyOptions());
      }
    }

    /// <summary>
    /// Devices on an AC-capable BTS never count as mobility devices here, which also disables rate
    /// editing.
    /// </summary>
    public bool IsMobilityDevice
    {
      get
      {
        return _device.MobilityType == BLConsts.MobilityTypes.mobility && !_bts.Support.AcSupported;
      }
    }

    /// <summary>
    /// Example: with MaxNumOfTimeSlots 10, consecutive-slot support gives a cap of 9, otherwise 10
    /// / 2 = 5.
    /// </summary>
    public UpdateMobilityServiceViewModel(ICpeRemote device)
    {
      _device = device;
      _sector = IoC.Get<IDataAccess>().Sector;
      _bts = _sector.Bts;
      _maxNumberOfTimeslots = _bts.Support.ConsecutiveTimeSlots
        ? _bts.MaxNumOfTimeSlots - 1
        : _bts.MaxNumOfTimeSlots / 2;
      RateItems = new ObservableCollection<RateItem>();
      DualAntennaModeSelection = new DualAntennaModeSelectionViewModel(_bts, _bts.Support.AntennaAutoSelectSupported);
      // Subscribing here, before activation, means later AntennaMode assignments reach
      // AntennaModeChanged.
      DualAntennaModeSelection.AntennaModeChanged += AntennaModeChanged;
    }

    /// <summary>
    /// Unsubscribes first so later transitions do not queue more messages, then shows the message
    /// and closes on the UI thread.
    /// </summary>
    private void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
    {
      var eventId = (BtsEventID)e.EventID;
      if (eventId == BtsEventID.SectorNotAccessible)
      {
        RemoveEvents();
        Dispatch.BeginOnUiThread(() =>
                                 {
                                   MessageBoxViewModel.Show(LinkDisconnectedMsg, DisplayName, MessageBoxButton.OK, MessageBoxImage.None, false);
                                   TryClose();
                                 });
      }
    }

    public System.Windows.Input.ICommand CancelCommand
    {
      get { return ActionCommand.Do(TryClose); }
    }

    public System.Windows.Input.ICommand ApplyCommand
    {
      // Builds a new command on each read; it can execute only while IsDirty is true.
      get { return ActionCommand.When(() => IsDirty).Do(PerformApply); }
    }

    private void PerformApply()
    {
      SetDirtyValues();
    }

    #region Overrides

    protected override void OnActivate()
    {
      DisplayName = string.Format("{0} (Level {1})", GlobalResource.WindowNameUpdate, _device.MobilityLevel);
      AddEvents();
      InitFields();
    }

    protected override void OnDeactivate(bool close)
    {
      // Drops the state machine subscription so a closed dialog stops reacting to BTS transitions.
      base.OnDeactivate(close);
      RemoveEvents();
    }

    #endregion Overrides

    #region Events

    private void AddEvents()
    {
      _bts.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompleted;
    }

    private void RemoveEvents()
    {
      if (_bts != null && _bts.StateMachine != null)
        _bts.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompleted;
    }

    #endregion

    protected virtual void InitFields()
    {
      // enumerate all modules with the same type and level
      Predicate<IMobilityDevice> myTypeAndLevel = delegate (IMobilityDevice a)
                                                  {
                                                    return a.MobilityType == _device.MobilityType &&
                                                      a.MobilityLevel == _device.MobilityLevel;
                                                  };

      // The BTS's downlink resource count, fed into the per-CPE maximum below.
      _availableNumOfTimeSlots = _sector.Bts.NumOfResources.DownLink;
      _initialRateIndex = IsMobilityDevice ? _device.AirRate : ADAPTIVE_RATE_INDEX;
      // selecting the CPEs within this level
      var cpesInSameLevel = _sector.Cpes.Where(a => myTypeAndLevel(a));
      var channelBw = _sector.Bts.ChannelManager.ChannelBW;
      // Must run before AntennaMode is assigned below, because AntennaModeChanged indexes the
      // chain lists built here.
      CreateRateTables(channelBw);
      // number of CPE's within this level
      var numberOfCpes = cpesInSameLevel.Count();
      // Shares the available slots plus what the level's CPEs hold evenly among them. Example: cap
      // 9, available 4, device holding 2, 3 CPEs gives (4 + 2 * 3) / 3 = 3, so the max is 3.
      MaxLevelTimeSlots = Math.Min(_maxNumberOfTimeslots, (_availableNumOfTimeSlots + _device.NumOfResources.DownLink * numberOfCpes) / numberOfCpes);
      // Minimum of 2 timeslots when Link32 is supported, otherwise 1.
      MinLevelTimeSlots = _bts.Support.Link32Supported ? 2 : 1;
      AntennaMode = _device.Antenna.AntennaTxMode;
      RequiredLevelTimeSlots = _device.NumOfResources.DownLink;
      NotifyOfPropertyChange(() => ConfigMismatchOccured);
    }

    /// <summary>
    /// Applies the edits in order: confirm, antenna, rate, one UpdateTables request, then timeslots
    /// per CPE, then optional resync and close.
    /// </summary>
    protected virtual void SetDirtyValues()
    {
      var update = false;
      var resync = false;
      // SetTimeSlots consumes this list by removing each id as it is handled.
      List<int> cpeIds = _sector.GetMobilityCpeIds(_device.MobilityType, _device.MobilityLevel);
      // SelectedRateItem may be null, so it is checked as in IsDirty. It is set once the
      // antenna mode is first assigned, but only when the rate tables were built.
      var rateChanged = SelectedRateItem != null && SelectedRateItem.RateIndex != _initialRateIndex;
      if (AntennaMode != _device.Antenna.AntennaTxMode || // if antenna is not the same OR 
        RequiredLevelTimeSlots != _device.NumOfResources.DownLink || // if timeslots are not the same OR
        rateChanged)  // rate index is not the same
      {
        // The prompt mentions resync only when the rate changed, though an antenna change also
        // resyncs below.
        if (!WarningMessageRequest(rateChanged)) return; //If user cancels the operation 
      }

      IsBusy = true;
      if (AntennaMode != _device.Antenna.AntennaTxMode)
      {
        // A new antenna mode resets mobility devices to adaptive; if a rate was also chosen, the
        // write below comes later and replaces it before UpdateTables is sent.
        if (IsMobilityDevice)
          _bts.SetAttributeData(MibAttributes.CpeDesiredRateIndex, ADAPTIVE_RATE_INDEX, cpeIds);
        _bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)AntennaMode, cpeIds);
        update = true;
        resync = true;
      }
      if (rateChanged)
      {
        _bts.SetAttributeData(MibAttributes.CpeDesiredRateIndex, SelectedRateItem.RateIndex, cpeIds);
        update = true;
        resync = true;
      }

      // The resync path closes the dialog through ResyncUpdatedHsus' finally block; otherwise this
      // callback clears the busy flag and closes.
      Action finishedActionCallback = () =>
                                      {
                                        if (resync)
                                        {
                                          ResyncUpdatedHsus();
                                        }
                                        else
                                        {
                                          IsBusy = false;
                                          TryClose();
                                        }
                                      };

      if (update)
      {
        // Timeslots are written only after this request succeeds, so they go out in their own
        // UpdateTables requests.
        _bts.SetDataRequest(BLConsts.eMPBLInterrupts.UpdateTables,
                                       result =>
                                       {
                                         if (result == null || result.Error != null)
                                         {
                                           IsBusy = false;
                                           MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName, 
                                                                    MessageBoxButton.OK, MessageBoxImage.Asterisk, false);
                                           TryClose();
                                           return;
                                         }
                                         if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink)
                                         {
                                           SetTimeSlots(cpeIds,
                                                        new Dictionary<string, int>
                                                        {
                                                          {MibAttributes.CpeNumberOfTs, RequiredLevelTimeSlots}
                                                        },
                                                        finishedActionCallback);
                                         }
                                         else
                                         {
                                           finishedActionCallback.Invoke();
                                         }
                                       });
      }
      else
      {
        // With no antenna or rate change, only the per-CPE timeslot chain runs.
        if (RequiredLevelTimeSlots != _device.NumOfResources.DownLink)
        {
          SetTimeSlots(cpeIds,
                       new Dictionary<string, int>{ { MibAttributes.CpeNumberOfTs, RequiredLevelTimeSlots } },
                       finishedActionCallback);
        }
      }
    }

    /// <summary>
    /// Returns true only when the user presses OK.
    /// </summary>
    protected bool WarningMessageRequest(bool withResync)
    {
      var sb = new StringBuilder();
      sb.Append(string.Format(GlobalResource.updateMobilityServiceParameters, _device.MobilityLevel));
      if (withResync)
        sb.Append(Environment.NewLine).Append(GlobalResource.resyncHsuAtSameLevel);
      sb.Append(Environment.NewLine).Append(Environment.NewLine).Append(GlobalResource.genMsg_IF_CONTINUE);
      return MessageBoxViewModel.Show(sb.ToString(), DisplayName, MessageBoxButton.OKCancel, MessageBoxImage.Asterisk, false) == MessageBoxResult.OK;
    }

    private void CommunicationProblemMessage()
    {
      MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName, MessageBoxButton.OK,
                               MessageBoxImage.Asterisk, false);
    }

    /// <summary>
    /// Rates come from the mapping table keyed by channel bandwidth: entries 1 to 7 fill the single
    /// chain and 8 to 15 the dual chain. With AC support, only the adaptive entries are created.
    /// </summary>
    protected void CreateRateTables(int cbw)
    {
      var mappingTable = GlobalMethods.GetRateMappingTable(_bts.Support.AcSupported);

      // With no mapping table the chain lists stay unassigned.
      if (mappingTable == null) return;
      _singleChain = new List<RateItem>
      {
        new RateItem
        {
          RateIndex = ADAPTIVE_RATE_INDEX,
          AirRate = ADAPTIVE_RATE 
        }
      };
      _dualChain = new List<RateItem>
      {
        new RateItem
        {
          RateIndex = ADAPTIVE_RATE_INDEX,
          AirRate = ADAPTIVE_RATE
        }
      };
      _tripleChain = new List<RateItem>
      {
        new RateItem
        {
          RateIndex = ADAPTIVE_RATE_INDEX,
          AirRate = ADAPTIVE_RATE
        }
      };
      if (_bts.Support.AcSupported) return;
      for (int i = 1; i <= 7; i++)
      {
        _singleChain.Add(new RateItem
        {
          RateIndex = mappingTable[cbw].Keys[i],
          AirRate = mappingTable[cbw].Values[i].ToString()
        });
      }
      for (int i = 8; i <= 15; i++)
      {
        _dualChain.Add(new RateItem
        {
          RateIndex = mappingTable[cbw].Keys[i],
          AirRate = mappingTable[cbw].Values[i].ToString()
        });
      }
    }


    /// <summary>
    /// Writes the attributes for the first id in cpeIds, sends UpdateTables, removes that id and,
    /// after 500 ms, recurses for the next id. After the last one it invokes finishedCallback. A
    /// failed request stops the chain, clears the busy flag and closes the dialog.
    /// </summary>
    protected void SetTimeSlots(List<int> cpeIds,
                                       Dictionary<string, int> desiredTimeSlots,
                                       Action finishedCallback)
    {
      int cpeid = cpeIds[0];
      foreach (var key in desiredTimeSlots.Keys)
      {
        _bts.SetAttributeData(key, desiredTimeSlots[key], cpeid);
      }
      _bts.SetDataRequest(BLConsts.eMPBLInterrupts.UpdateTables,
                                     result =>
                                     {
                                       if (result == null || result.Error != null)
                                       {
                                         IsBusy = false;
                                         Dispatch.BeginOnUiThread(() =>
                                                                  MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, DisplayName, 
                                                                                           MessageBoxButton.OK, MessageBoxImage.Asterisk,false));
                                         TryClose();
                                         return;
                                       }

                                       // Removing the head is what moves the chain forward and
                                       // ends it once the list is empty.
                                       cpeIds.RemoveAt(0);
                                       if (cpeIds.Count > 0)
                                       {
                                         // One-shot delay: the handler stops and disposes its
                                         // timer before starting the next step.
                                         var timer = new System.Timers.Timer(500);
                                         timer.Elapsed +=
                                           (obj, eh) =>
                                           {
                                             timer.Stop();
                                             timer.Dispose();
                                             SetTimeSlots(cpeIds, desiredTimeSlots, finishedCallback);
                                           };
                                         timer.Start();
                                       }
                                       else
                                       {
                                         finishedCallback.Invoke();
                                       }
                                     });
    }

    /// <summary>
    /// Resyncs only accessible CPEs at the same type and level. Any exception is logged. The
    /// finally block clears the busy flag and closes the dialog in every case.
    /// </summary>
    protected void ResyncUpdatedHsus()
    {
      try
      {
        if (_sector.Cpes.Any(a => a.MobilityType == _device.MobilityType &&
         a.MobilityLevel == _device.MobilityLevel)) //verify that any HSU exists as part of this level 
        {
          _sector.Cpes.Where(a => a.MobilityType == _device.MobilityType &&
              a.MobilityLevel == _device.MobilityLevel) // perform resync
            .ToList()
            .ForEach(a =>
                     {
                       if (a.IsAccessible)
                       {
                         // Sets the AirResync attribute to 1, then triggers the Resync request
                         // with no callback.
                         a.SetAttributeData(MibAttributes.AirResync, 1, 0);
                         a.SetDataRequest(BLConsts.eMPBLInterrupts.Resync, null);
                       }
                     });
        }
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog("Failed to re-sync devices", "ResyncUpdatedHsus" + e.Message);
      }
      finally
      {
        IsBusy = false;
        TryClose();
      }
    }

    /// <summary>
    /// Picks the rate list for the new mode. Non-mobility devices get only adaptive. A
    /// single-antenna mode or single-stream link gets the single chain. DualAntennaForced gets the
    /// dual chain, or the triple chain on triple-stream links. Any other mode gets only adaptive.
    /// Example: a mobility device, DualAntennaForced, not single stream and not triple gives the
    /// dual chain.
    /// </summary>
    private void AntennaModeChanged(GlobalConsts.eAntennaTxMode txMode)
    {
      if (_bts.Support.AcSupported) return;
      List<RateItem> activeRateList;
      if (!IsMobilityDevice)
      {
        activeRateList = new List<RateItem> { _singleChain[0] };
      }
      else if (txMode == GlobalConsts.eAntennaTxMode.SingleAntenna || IsSingleStream)
      {
        activeRateList = _singleChain;
      }
      else if (txMode == GlobalConsts.eAntennaTxMode.DualAntennaForced && !IsTripleStream)
      {
        activeRateList = _dualChain;
      }
      else if (txMode == GlobalConsts.eAntennaTxMode.DualAntennaForced && IsTripleStream)
      {
        activeRateList = _tripleChain;
      }
      else
      {
        activeRateList = new List<RateItem> { _singleChain[0] };
      }

      RateItems.Clear();
      RateItems.AddRange(activeRateList);
      // Keeps the initial rate if the new list contains it; otherwise falls back to the first
      // entry, which is adaptive.
      SelectedRateItem = RateItems.FirstOrDefault(a => a.RateIndex == _initialRateIndex) ?? RateItems[0];
    }
  }
}
