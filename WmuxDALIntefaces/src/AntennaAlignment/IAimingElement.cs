/*
 * Numbers the states of one aim and of alignment reports, and declares the aiming element, an aim
 * at its own angle that can be sorted against other aims. An element takes polling data through
 * UpdateProcessState and final results through UpdateFinalData. It shows its state, progress and
 * best, next or no-throughput flags.
 */
using System;
using LogoFX.Data;

namespace WmuxDALIntefaces.AntennaAlignment
{
    public enum AimStates
    {
        None = 0,
        Initial,
        Disabled,
        Fixation,
        InProcess,
        Done,
        Aborted,
        /// <summary>
        /// Uninitialized is an alias of None, so both are 0.
        /// </summary>
        Uninitialized = None,
        /// <summary>
        /// Aiming is pinned to Aborted + 1 (7) because after the alias above the next implicit
        /// member would be 1 and collide with Initial. The members after it run on to Self at 13.
        /// </summary>
        Aiming = Aborted + 1,
        AimMeasuring,
        Completed,
        HaveStatistics,
        OnAim,
        ProcessStopped,
        // 022: the aim the antenna points at now.
        Self,
    }

    public enum AlignmentReportStates
    {
        Unknown = 0,
        Sucess = 1,
        Partially,
        AbortedTimeout,
        AbortedUnstableAnt,
        AbortedSyncLost,
        AbortedExternalCmd,
        Evaluating,
        StatAbort,
        StatAlignmentFailure,
        StatCompleteFirst,
        StatFinishedContiniousCyclic,
        StatStable,
        StatStoping,
        StatWrongData,
        // Members 016 names (their own values, after the device values).
        AbortFinished = 1000,
        AlignmentError = 1001,
        AlignmentSuccess = 1002,
    }

    public interface IAimingElement: IComparable<IAimingElement>
    {
        bool IsInRange(int newAngle);

        bool IsBest { get; }
        bool IsNext { get; }
        bool IsNoTput { get; }
        AimStates AimState { get; }
        IAlignmentFinalData FinalData { get; }
        int OwnAngle { get; }
        int Index { get; }
        int Progress { get; }
        void Restart();
        void DisableAim(bool isDisabled);
        void UpdateProcessState(IAlignmentPollingData data);
        void UpdateFinalData(IAlignmentFinalData data);
    }
}
