/*
 * Holds link quality detection state: an enabled flag plus current and base uplink and downlink
 * values. Each public setter stores its value and raises a change notification, even if the value
 * is unchanged. Nothing here compares current values against base values; they are only stored.
 */
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// EthernetCpe creates one of these in its constructor and exposes it without a public setter,
    /// so callers can change these values but not replace the object.
    /// </summary>
    internal class LinkQualityDetectionHsu : Model, ILinkQualityDetectionHsu
    {
        #region Fields

        private double _currentDownlink;
        private double _currentUplink;
        private double _baseUplink;
        private double _baseDownlink;
        private bool _isEnabled;

        #endregion

        #region Implementation of ILinkQualityDetectionHsu

        public bool IsEnabled
        {
            get
            {
                return _isEnabled;
            }

            set
            {
                _isEnabled = value;
                NotifyOfPropertyChange(() => IsEnabled);
            }
        }

        public double CurrentUplink
        {
            get
            {
                return _currentUplink;
            }
            set
            {
                _currentUplink = value;
                NotifyOfPropertyChange(() => CurrentUplink);
            }
        }

        public double CurrentDownlink
        {
            get
            {
                return _currentDownlink;
            }
            set
            {
                _currentDownlink = value;
                NotifyOfPropertyChange(() => CurrentDownlink);
            }
        }

        /// <summary>
        /// Base values start at zero until set.
        /// </summary>
        public double BaseUplink
        {
            get
            {
                return _baseUplink;
            }
            set
            {
                _baseUplink = value;
                NotifyOfPropertyChange(() => BaseUplink);
            }
        }

        public double BaseDownlink
        {
            get
            {
                return _baseDownlink;
            }
            set
            {
                _baseDownlink = value;
                NotifyOfPropertyChange(() => BaseDownlink);
            }
        }

        #endregion
    }
}
