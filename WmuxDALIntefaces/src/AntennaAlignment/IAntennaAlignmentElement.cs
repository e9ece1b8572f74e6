using System;
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;
using System.Collections.ObjectModel;
using WmuxDALIntefaces.DebugTools;

namespace WmuxDALIntefaces.AntennaAlignment
{
    /// <summary>
    /// NotSupported = -1 lies below Unknown, so devices without alignment support can be told
    /// apart.
    /// </summary>
    public enum DeviceAlignmentStatuses
    {
        NotSupported = -1,
        Unknown = 0,
        Scanning,
        Waiting,
        BiDirectional,
        Evaluate2X2,
        Evaluate3X3,
        Finished,
        StartOfContinues,
        Continues,
        NA,
        Running,
        Running3X3,
        Under3X3,        
        // The alignment states of a CPE that 006's AlignmentStateToVisibilityConverter shows.
        AlignmentNotRequired,
        AlignmentRequiredFirst,
        AlignmentRequiredSecond,
        AlignmentInProcessFirst,
        AlignmentInProcessSecond,
        RealignmentInProcess,
        // 022: the unit reports a finished alignment.
        Aligned = Finished,
        // Members 016 names (their own values, after the device values).
        ALIGNMENT_MGT_ALIGNMENT_ERROR = 1000,
        ALIGNMENT_MGT_ALIGNMENT_STATUS_UNKNOWN = 1001,
        ALIGNMENT_MGT_SYSTEM_NOT_INITIALIZED = 1002,
        ALIGNMENT_MGT_SYSTEM_SHUTDOWN = 1003,
        ALIGNMENT_MGT_TRACKING_DEV_NOT_FOUND = 1004,
        Aborted = 1005,
        Aligning_Step1 = 1006,
        Aligning_Step2 = 1007,
        Aligning_Step3 = 1008,
        Completed = 1009,
        None = 1010,
        Skipped = 1011,
        // 016's HSU card shows Start as the start of the continuous phase: the unit's StartOfContinues.
        Start = StartOfContinues,
        // The top-LED antenna states of a remote unit (016 shows them in the HSU list), as the base unit's link record
        // (009 BtsSnmpParseHelper, byte 61) gives them: aligned is the finished alignment, removed 0 and unspecified -1 (no
        // byte: a unit without alignment data), the states 016 CpeRemoteCommandsService tests as -1 and 0.
        TOP_LED_SBT_ANT_STATE_ALIGNED = Finished,
        TOP_LED_SBT_ANT_STATE_PASSIVE = 1014,
        TOP_LED_SBT_ANT_STATE_REMOVED = Unknown,
        TOP_LED_SBT_ANT_STATE_SYNCED = 1016,
        TOP_LED_SBT_ANT_STATE_UNSPECIFIED = NotSupported,
        // The alignment steps of a remote unit (016: channel and command checks). The per-HSU Register (016
        // CpeRemoteCommandsService) tests the first three where the HSU list's tests the top-LED states above.
        Calibration1 = TOP_LED_SBT_ANT_STATE_ALIGNED,
        Calibration2 = TOP_LED_SBT_ANT_STATE_PASSIVE,
        Coarse = TOP_LED_SBT_ANT_STATE_SYNCED,
        CoarseAzi = 1021,
        CoarseElevation = 1022,
        FineAziWithFreezeInitiator = 1023,
        FineAZIResponder = 1024,
        FineElevationResponder = 1025,
    }

    /// <summary>
    /// Runs from InitialState to AlignmentFinished; AlignmentFailed and AlignmentDone are the end
    /// results.
    /// </summary>
    public enum AlignmentStates
    {
        InitialState = 0,
        WaitForFirstSync,
        FirstSynchToHbs,
        MeasuringProcess,
        AimingProcess,
        MoveToBest,
        LastMeasuring,
        AlignmentFinished,
        LockTheAntenna,
        UnstableAntenna,
        FixationInProcess,

        AlignmentFailed,
        AlignmentDone,
        Initial = InitialState,
        LockRequired = LockTheAntenna,
        Fixation = FixationInProcess,
        Failure = AlignmentFailed,
        Success = AlignmentDone,
        Error,
        InProgress,
        LastInProgress,
        OperationalData,
        OperationalLastData,
        ProcessStopped,
        ReadyToAlign,
        WrongData,
        // 022's names (alignment page converters): new states first, then the steps above by their names there.
        Unknown,
        Aligning,
        GoingToBest,
        GettingStartCommand,
        WaitingForStartAlignmentCommand,
        NoMeasurements,
        FTACalibration,
        Default = InitialState,
        LookingForSector = WaitForFirstSync,
        SectorFoundRecordData = FirstSynchToHbs,
        Sweep = MeasuringProcess,
        ModelBestLook = AimingProcess,
        GoingToMove2Best = MoveToBest,
        MoveToLocked = LockTheAntenna,
    }

    /// <summary>
    /// Numbered from 1 because the values are sent to the device.
    /// </summary>
    public enum AlignmentSetCommands
    {
        Start = 1,
        Evaluate = 2,
        Finish = 3,
        Abort = 4,

        EvaluateBest = 5,
        StopAlignment = 6,
    }

    

    /// <summary>
    /// One handler for each alignment transition; the element calls these as its state changes.
    /// </summary>
    public interface IAlignmentStateMachine
    {

        void OnInitialState();
        void OnAimingProcess();
        void OnMeasuringFinished();
        void OnMeasuringAborted();
        void OnMeasuringProcess();
        void OnLastMeasuring();
        void OnMoveToBest();
		void OnAlignmentFinished();
		void OnLastMeasuringAborted();
        void OnAbortedUnstableAnt();
        void OnStabilizedAnt();
        void OnLockRequired();
        void OnLastStabilizedAnt();
        void OnFixation();
        void OnNoBestDetected();
        void OnLastFixation();
        void OnLastAiming();
    }

    
    /// <summary>
    /// Final measurements for one aiming position; CleanUp clears them before the position is
    /// reused.
    /// </summary>
    public interface IAlignmentFinalData 
    {
        /// <summary>
        /// loaded from the channels list. varies according the cbw.
        /// </summary>
        int ManualAngle { get; }

        double DownlinkTput { get; }
        double UplinkTput { get; }
        /// <summary>
        /// CurrentTxRatio is the only settable member, so the ratio can be updated after the data
        /// is loaded.
        /// </summary>
        double CurrentTxRatio { get; set;}

        double SumTput { get; }
        double WeightedSum { get; }
        double DownLinkRatio { get; }
        int RssChain1 { get; }
        int RssChain2 { get; }
        int RssChain3 { get; }
        int MinRss { get; }

        /// <summary>
        /// ElectronicAnglesSum should equal the sum of this list.
        /// </summary>
        List<int> ElectronicAngles { get; }
        int ElectronicAnglesSum { get; }

        int McsIndexUp { get; }
        int McsIndexDown { get; }

        string Configuration { get; }
        void UpdateData(IAlignmentFinalData data);
        void CleanUp();
        bool IsFixAngleRequired { get; }
    }

    /// <summary>
    /// Progress of the 3x3 step; Alignment3X3Step counts up to Alignment3X3TotalSteps.
    /// </summary>
    public interface IAlignmentPollingData
    {
        int Alignment3X3Step { get; }
        int Alignment3X3TotalSteps { get; }

        DeviceAlignmentStatuses AlignmentStatus { get; }
        AlignmentReportStates ReportStat { get; }

    }

    /// <summary>
    /// The alignment process for one CPE; it is disposable, so its owner must dispose it to stop
    /// the process.
    /// </summary>
    public interface IAntennaAlignmentElement : IAlignmentStateMachine, IModel, INotifyPropertyChanged, IHaveId<int>, IDisposable
    {
        event Action<int> CurrentAngleChanged;

        event Action OnContinueAlignment;
        event Action OnRestartAlignment;

        int CurrentAngle { get; }
        AlignmentStates OverallProcessState { get; }
        ObservableCollection<IAimingElement> AimingElementsCollection { get; }

        ICpeDirect CpeDevice { get; }
        
        void ContinueAlignmentRequest();
        void StartAlignmentProcess();
        void ReStartAlignmentProcess();
        void ContinueToLastMeasuring();
        void ResetNextElement();
        /// <summary>
        /// The callback reports whether finishing succeeded.
        /// </summary>
        void FinishAlignmentProcess(Action<bool> resp);

        /// <summary>
        /// Raised when a new aiming element has to be added to AimingElementsCollection.
        /// </summary>
        event Action<IAimingElement> AddElementRequired;
        void StopProcess();
    }
}
