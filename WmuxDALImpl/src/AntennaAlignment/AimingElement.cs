/*
 * Holds the state of one scanning angle in antenna alignment: its fixed angle, scan order,
 * progress, result data and flags for next, best and user-disabled. A collection helper creates
 * one per angle and later sets the internal IsNext, IsBest and AimState flags. The alignment
 * element that owns the shared collection is taken from IoC in the constructor, so IoC must be
 * configured first. Polling updates feed Progress, and final results mark the aim Completed and
 * are compared by summed throughput.
 */
using System;
using System.Linq;
using System.Linq.Expressions;
using Caliburn.Micro;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces;

namespace WmuxDALImpl.AntennaAlignment
{
    /// <summary>
    /// Property setters raise change notifications through the base model for bound views.
    /// </summary>
    public class AimingElement : Model, IAimingElement, IComparable<IAimingElement>
    {
        private bool _isBest;
        private bool _isNext;
        private int _progress;
        private AimStates _aimState;
        private bool _isDisabledByUser;
        private bool _canUserDisable;

        /// <summary>
        /// Fixed at construction; it is both the steering angle and the key for the final data.
        /// </summary>
        public int OwnAngle
        {
            get; private set;
        }

        /// <summary>
        /// Scan order: the aim with the lowest Index still Uninitialized runs next.
        /// </summary>
        public int Index { get; set; }

        public IAntennaAlignmentElement AlignmentElement { get; set; }

        public bool IsNext
        {
            get { return _isNext; }
            internal set
            {
                _isNext = value;
                NotifyOfPropertyChange(() => IsNext);

            }
        }

        public AimStates AimState
        {
            get { return _aimState; }
            internal set
            {
                _aimState = value;
                NotifyOfPropertyChange(() => AimState);
            }
        }

        public int Progress
        {
            get { return _progress; }
            set
            {
                if (_progress == value)
                {
                    return;
                }
                _progress = value;
                NotifyOfPropertyChange(() => Progress);
            }
        }

        /// <summary>
        /// Marking an aim best also stops the user from disabling it, and clearing it leaves
        /// CanUserDisable unchanged.
        /// </summary>
        public bool IsBest
        {
            get { return _isBest; }
            internal set
            {
                _isBest = value;
                NotifyOfPropertyChange(() => IsBest);
                if (_isBest)
                {
                    CanUserDisable = false;
                }
            }
        }

        public bool IsDisabledByUser
        {
            get { return _isDisabledByUser; }
            set
            {
                // User changes are taken only while the overall process is stopped; at other times
                // the value is silently dropped.
                if (AlignmentElement.OverallProcessState != AlignmentStates.ProcessStopped)
                {
                    return;
                }

                // An aim already disabled cannot be re-enabled once every aim in the collection
                // has left the Uninitialized state.
                if (_isDisabledByUser)
                {
                    if (AlignmentElement.AimingElementsCollection.All(a => a.AimState != AimStates.Uninitialized))
                    {
                        return;
                    }
                }


                _isDisabledByUser = value;
                NotifyOfPropertyChange(() => IsDisabledByUser);
                // Disabling moves the aim to Disabled and re-enabling moves it back to
                // Uninitialized; the owner then recomputes which aim is next.
                DisableAim(_isDisabledByUser);
                AlignmentElement.ResetNextElement();
            }
        }

        public bool CanUserDisable
        {
            get { return _canUserDisable; }
            set
            {
                _canUserDisable = value;
                NotifyOfPropertyChange(() => CanUserDisable);
            }
        }

        public IAlignmentFinalData FinalData { get; set; }

        public AimingElement(int ownAngle)
        {
            OwnAngle = ownAngle;
            AimState = AimStates.Uninitialized;
            // The constructor fetches the shared alignment element, so building an aim needs the
            // data layer already set up.
            AlignmentElement = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            FinalData = new AlignmentFinalData(OwnAngle);
            // The 0 degree aim can never be disabled by the user.
            CanUserDisable = OwnAngle != 0;
        }

        /// <summary>
        /// True only when newAngle is within two degrees either way: for OwnAngle 20, 22 gives
        /// delta 2 and is in range, while 23 is not.
        /// </summary>
        public bool IsInRange(int newAngle)
        {
            var delta = newAngle - OwnAngle;
            return delta < 3 && delta > -3;
        }

        public void Restart()
        {
            // Writes the field directly, skipping the setter's process-state check and its
            // notification.
            _isDisabledByUser = false;
            AimState = AimStates.Uninitialized;
            IsBest = false;
            IsNext = false;
            Progress = 0;
            CanUserDisable = OwnAngle != 0;
            FinalData.CleanUp();
        }

        /// <param name="isDisabled"> True is the process is disable </param>
        public void DisableAim(bool isDisabled)
        {
            AimState = isDisabled ? AimStates.Disabled : AimStates.Uninitialized;
        }

        /// <summary>
        /// Campare by SumTput
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public int CompareTo(IAimingElement other)
        {

            // Orders aims by ascending summed throughput, so a sort puts the highest throughput
            // last.
            if (other.FinalData.SumTput > FinalData.SumTput)
            {
                return -1;
            }

            if (other.FinalData.SumTput == FinalData.SumTput)
            {
                return 0;
            }

            return 1;
        }

        public void UpdateProcessState(IAlignmentPollingData data)
        {
            // Statuses other than these three leave Progress unchanged.
            switch (data.AlignmentStatus)
            {
                case DeviceAlignmentStatuses.Under3X3:
                    Progress = 10;
                    break;
                case DeviceAlignmentStatuses.Running:
                    Progress = 20;
                    break;
                case DeviceAlignmentStatuses.Running3X3:
                    // The 3x3 stage fills 20 to 100 percent: step 3 of 12 gives 20 + 0.25 * 80 =
                    // 40.
                    Progress = (int)(20 + ((double)data.Alignment3X3Step / (double)data.Alignment3X3TotalSteps) * 80);
                    break;
            }
        }

        public void UpdateFinalData(IAlignmentFinalData data)
        {
            // The result is copied into the existing final data object, not put in its place.
            FinalData.UpdateData(data);
            AimState = AimStates.Completed;
            // Progress goes back to 0 once the result is stored.
            Progress = 0;
        }

        internal void ClearProgress()
        {
            AimState = AimStates.Uninitialized;
            Progress = 0;
        }

        public bool IsNoTput
        {
            // True when either direction reports zero throughput.
            get { return FinalData.UplinkTput == 0.0 || FinalData.DownlinkTput == 0.0; }
        }
    }
}
