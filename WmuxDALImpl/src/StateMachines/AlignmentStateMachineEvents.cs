using WmuxDALIntefaces;

namespace WmuxDALImpl.StateMachines.session.Events
{
    /// <summary>
    /// The event ids that AntennaAlignmentStateMachine's transitions are keyed by. The element sends
    /// AlignmentEventIds (cast to int), so each name here carries the value of the id it stands for.
    /// </summary>
    internal static class AlignmentStateMachine
    {
        internal enum Events
        {
            AlignmentStarted = AlignmentEventIds.Aiming,
            AntennaFixed = AlignmentEventIds.InRange,
            SelectedBestIfAvailable = AlignmentEventIds.MoveToBest,
            AntennaStabelized = AlignmentEventIds.AntennaLocked,
            MeasuringFinished = AlignmentEventIds.MeasuringFinished,
            AntToAbortedUnstab = AlignmentEventIds.UnstableAntenna,
            MovingToMeasuring = AlignmentEventIds.AntennaStabilized,
            ResetAlignment = AlignmentEventIds.Restart,
            MeasuringAborted = AlignmentEventIds.MeasuringAborted,
            NoBestDetect = AlignmentEventIds.NoBestDetected,
        }
    }
}
