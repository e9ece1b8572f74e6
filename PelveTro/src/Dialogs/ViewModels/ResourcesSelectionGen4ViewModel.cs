/*
 * Holds the DL and UL resource amounts chosen for one CPE and checks each against the amount
 * available. It also derives a display scale from the CPE's throughput capacity limit. The owner
 * sets the available amounts and listens to the two events, which fire on every selection
 * assignment.
 */
using System;
using System.Linq.Expressions;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class ResourcesSelectionGen4ViewModel : ObjectViewModel
    {
        /// <summary>
        /// Caps MajorDivisionsCount and also multiplies the capacity ratio into LinkCapacityLimit.
        /// </summary>
        protected const int MAX_MAJOR_DEVISION = 10;
        private const int MIN_RESOURCE_ALLOCATION_VALUE = 10;


        #region Fields
        
        private IHsuResource _resources;
        protected int _selectedDlValue;
        protected int _selectedUlValue;
        protected int _availableDlResources;
        protected int _availableUlResources;
        protected ICpeRemote _cpe;
        protected double _linkCapacityLimit;
        #endregion

        #region Properties

        public double LinkCapacityLimit
        {
            get { return _linkCapacityLimit; }
        }

        public int MajorDivisionsCount
        {
            get
            {
                // For example, a limit of 30 gives 6 divisions, and any limit of 100 or more gives
                // 10.
                if (LinkCapacityLimit >= 100)
                {                  
                    return MAX_MAJOR_DEVISION;
                }

                return (int)(_linkCapacityLimit / 5);
            }
        }

        public int LastRelevantValue
        {
            get { return CalcLastRelevantValue(_resources); }
        }

        private int CalcLastRelevantValue(IHsuResource resources)
        {
            return 500;
        }

        public int SelectedDlValue
        {
            // An unset value of 0 reads as 10, so both display and legality use the minimum
            // allocation instead of 0.
            get { return (_selectedDlValue == 0 ? MIN_RESOURCE_ALLOCATION_VALUE : _selectedDlValue); }
            set
            {
                _selectedDlValue = value;

                OnPropertyChanged(() => SelectedDlValue);
                OnPropertyChanged(() => IsDlValueLegal);

                // Fires after the notifications and also when the same value is assigned again.
                if (DlResourcesSelectionValueChanged != null)
                    DlResourcesSelectionValueChanged(value);
            }
        }
        public int SelectedUlValue
        {
            get { return (_selectedUlValue == 0 ? MIN_RESOURCE_ALLOCATION_VALUE : _selectedUlValue); }
            set
            {
                _selectedUlValue = value;

                OnPropertyChanged(() => SelectedUlValue);
                OnPropertyChanged(() => IsUlValueLegal);

                if (UlResourcesSelectionValueChanged != null)
                    UlResourcesSelectionValueChanged(value);
            }
        }

        public int AvailableDlResources
        {
            get { return _availableDlResources; }
            set
            {
                _availableDlResources = value;
                OnPropertyChanged(() => AvailableDlResources);
                OnPropertyChanged(() => IsDlValueLegal);
            }
        }

        public int AvailableUlResources
        {
            get { return _availableUlResources; }
            set
            {
                _availableUlResources = value;
                OnPropertyChanged(() => AvailableUlResources);
                OnPropertyChanged(() => IsUlValueLegal);
            }
        }

        public bool IsDlValueLegal
        {
            get
            {
                // For example, an unset selection reads as 10, which is illegal when only 8 are
                // available.
                return SelectedDlValue <= AvailableDlResources;
            }
        }

        public bool IsUlValueLegal
        {
            get
            {
                return SelectedUlValue <= AvailableUlResources;
            }
        }
        public IHsuResource Resources
        {
            get
            {
                return _resources;
            }
            private set
            {
                _resources = value;

                OnPropertyChanged(() => Resources);
            }
        }
        #endregion
        #region Implementation
        public ResourcesSelectionGen4ViewModel(ICpeRemote cpe)
            : base(cpe)
        {
            _cpe = cpe;

            Resources = _cpe.HsuResources;

            // For example, a CapacityLimit of 25000 gives 2.5, which rounds up to 3, for a limit
            // of 30. A ratio of 1 or less is not rounded, so 5000 gives 0.5 and a limit of 5.
            var capacityLimit = (_cpe.Throughput.CapacityLimit / 10000d);
            if (capacityLimit > 1)
            {
                capacityLimit = Math.Ceiling(capacityLimit);
            }

            _linkCapacityLimit = capacityLimit * MAX_MAJOR_DEVISION;
       }
        #endregion

        public event Action<int> DlResourcesSelectionValueChanged;
        public event Action<int> UlResourcesSelectionValueChanged;
    }
}
