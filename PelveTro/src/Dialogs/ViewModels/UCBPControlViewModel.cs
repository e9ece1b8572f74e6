/*
 * Holds two editable BTS settings, a sharing percentage and a minimum CS length, together with the
 * bounds and steps the view uses for them. Both values start at their minimums, and a snapshot is
 * taken by ResetChanges. The dirty flags compare the current values with that snapshot.
 * IsSupported combines the BTS feature flag, a positive sharing percentage and a band check.
 */
using System;
using System.Linq;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class UCBPControlViewModel : ObjectViewModel<IBts>
    {
        /// <summary>
        /// Sharing percentage runs from 15 to 75 in steps of 5. The setter does not clamp, so only
        /// the view enforces these limits.
        /// </summary>
        private const int MIN_SHARING_PERCENTAGE = 15;
        private const int MAX_SHARING_PERCENTAGE = 75;
        private const int SHARING_PERCENTAGE_INCREMENT = 5;

        /// <summary>
        /// Minimum CS length runs from 5 to 20 in steps of 1, with no clamping in the setter.
        /// </summary>
        private const int MIN_MINCS_LENGTH = 5;
        private const int MAX_MINCS_LENGTH = 20;
        private const int MINCS_INCREMENT = 1;

        private int _sharingPercentage;

        public int SharingPercentage
        {
            get { return _sharingPercentage; }
            set
            {
                _sharingPercentage = value;
                NotifyOfPropertyChange(() => SharingPercentage);
                // IsSupported depends on the sharing percentage, so it is re-announced on each
                // change.
                NotifyOfPropertyChange(() => IsSupported);
            }
        }
        public int SharingPercentageMinimum { get { return MIN_SHARING_PERCENTAGE; } }
        public int SharingPercetnageMaximum { get { return MAX_SHARING_PERCENTAGE; } }
        public int SharingPercentageIncrement { get { return SHARING_PERCENTAGE_INCREMENT; } }

        private int _minCsLengthValue;
        public int MinCSLengthValue
        {
            get { return _minCsLengthValue; }
            set
            {
                _minCsLengthValue = value;
                NotifyOfPropertyChange(() => MinCSLengthValue);
            }
        }
        public int MinCSLengthMinimumValue { get { return MIN_MINCS_LENGTH; } }
        public int MinCSLengthMaximumValue { get { return MAX_MINCS_LENGTH; } }
        public int MinCsLengthIncrement { get { return MINCS_INCREMENT; } }

        public bool IsSupported
        {
            get
            {
                // Because && binds before ||, the band matches when BandId contains both "F3" and
                // "FCC", or when FreqId starts with "5103". A null CurrentBand never matches.
                var isBand = _btsDevice.CurrentBand != null && _btsDevice.CurrentBand.BandId.Contains("F3") && _btsDevice.CurrentBand.BandId.Contains("FCC") || _btsDevice.CurrentBand != null && _btsDevice.CurrentBand.FreqId != null && _btsDevice.CurrentBand.FreqId.StartsWith("5103");
                return _btsDevice.Support.UCBPFeatureSupported && SharingPercentage > 0 && isBand;
            }
        }

        public bool IsDirty
        {
            get
            {
                return (_originalSharingPercentageValue != SharingPercentage) ||
                       (_originalMinCsLengthValue != MinCSLengthValue);
            }

        }
        public bool IsSharingPercentageDirty
        {
            get
            {
                return _originalSharingPercentageValue != SharingPercentage;
            }
        }
        public bool IsMinCsLengthDirty
        {
            get
            {
                return _originalMinCsLengthValue != MinCSLengthValue;
            }
        }

        private IBts _btsDevice;
        private int _originalSharingPercentageValue;
        private int _originalMinCsLengthValue;

        public UCBPControlViewModel(IBts btsDevice) : base(btsDevice)
        {
            _btsDevice = btsDevice;

            // Starts at the minimums, and the snapshot below makes this starting state clean.
            SharingPercentage = SharingPercentageMinimum;
            MinCSLengthValue = MinCSLengthMinimumValue;

            ResetChanges();
        }

        /// <summary>
        /// Takes the current values as the new baseline, so both dirty flags become false until the
        /// next edit.
        /// </summary>
        public void ResetChanges()
        {
            _originalSharingPercentageValue = SharingPercentage;
            _originalMinCsLengthValue = MinCSLengthValue;
        }

    }
}
