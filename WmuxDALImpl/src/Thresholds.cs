/*
 * Holds a performance monitor's six alarm thresholds as strings and raises PropertyChanged
 * whenever one is set. Instances start with every value empty. Clone produces a detached copy,
 * which the manager hands to callers while keeping its own instance as the baseline for change
 * checks.
 */
using System;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    /// <summary>
    /// OnPropertyChanged comes from the LogoFX model base.
    /// </summary>
    public class Thresholds : Model, IThresholds
    {
        #region Constructor
        public Thresholds()
        {
            // Starting from empty strings rather than null lets callers call Equals on the values
            // of a fresh instance without a null check.
            _rslThresh_1 = String.Empty;
            _rslThresh_2 = String.Empty;
            _tslThresh = String.Empty;
            _bberThresh = String.Empty;
            _capacityThresh = String.Empty;
            _trafficThresh = String.Empty;
        }
        #endregion

        #region Fields
        private String _rslThresh_1;
        private String _rslThresh_2;
        private String _tslThresh;
        private String _bberThresh;
        private String _capacityThresh;
        private String _trafficThresh;
        #endregion Fields

        #region IThresholds Members
        /// <summary>
        /// Each setter stores the value as given, null included, and raises PropertyChanged on
        /// every assignment, even when the value is unchanged.
        /// </summary>
        public String RslThresh_1
        {
            get
            {
                return _rslThresh_1;
            }
            set
            {
                _rslThresh_1 = value;
                OnPropertyChanged(() => RslThresh_1);
            }
        }
        public String RslThresh_2
        {
            get
            {
                return _rslThresh_2;
            }
            set
            {
                _rslThresh_2 = value;
                OnPropertyChanged(() => RslThresh_2);
            }
        }
        public String TslThresh
        {
            get
            {
                return _tslThresh;
            }
            set
            {
                _tslThresh = value;
                OnPropertyChanged(() => TslThresh);
            }
        }
        public String BberThresh
        {
            get
            {
                return _bberThresh;
            }
            set
            {
                _bberThresh = value;
                OnPropertyChanged(() => BberThresh);
            }
        }
        public String CapacityThresh
        {
            get
            {
                return _capacityThresh;
            }
            set
            {
                _capacityThresh = value;
                OnPropertyChanged(() => CapacityThresh);
            }
        }
        public String TrafficThresh
        {
            get
            {
                return _trafficThresh;
            }
            set
            {
                _trafficThresh = value;
                OnPropertyChanged(() => TrafficThresh);
            }
        }
        #endregion

        /// <summary>
        /// Copies all six values into a new instance; strings are immutable, so later sets on
        /// either object leave the other unchanged. The copy raises its own PropertyChanged during
        /// the initializer, before any handler can be attached.
        /// </summary>
        public IThresholds Clone()
        {
            var clone = new Thresholds
                            {
                                TslThresh = this.TslThresh,
                                RslThresh_1 = this.RslThresh_1,
                                RslThresh_2 = this.RslThresh_2,
                                BberThresh = this.BberThresh,
                                TrafficThresh = this.TrafficThresh,
                                CapacityThresh = this.CapacityThresh
                            };
            return clone;
        }

    }
}
