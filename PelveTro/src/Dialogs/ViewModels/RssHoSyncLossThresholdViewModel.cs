/*
 * Edits per-mobility-level RSS thresholds A to D and an interval for a sector. InitData reads the
 * thresholds through IDataAccess and the interval from Model, and keeps them as a baseline that
 * IsDirty and SetData compare against. A level is enabled only when the device dictionary contains
 * it, and disabled levels are ignored when looking for changes. SetData writes back what changed,
 * and UpdateInitialValues then moves the baseline to the current values. A mobility-registration
 * event re-reads which levels exist, and Dispose removes that subscription.
 */
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class RssHoSyncLossThresholdViewModel : LogoFX.ViewModels.ObjectViewModel<IBtsSector>
    {
        /// <summary>
        /// Threshold setters do not clamp; this range is only exposed to the view through
        /// MinRssThresholdRange and MaxRssThresholdRange.
        /// </summary>
        private const int MIN_THRESHOLD = -100;
        private const int MAX_THRESHOLD = -40;
        private int _rssThresholdA;
        private int _rssThresholdB;
        private int _rssThresholdC;
        private int _rssThresholdD;
        private int _rssThresholdInterval;
        /// <summary>
        /// Baseline interval, set by InitData and UpdateInitialValues, against which
        /// RssSynclossInterval is compared.
        /// </summary>
        private int _rssThresholdIntervalInit;
        /// <summary>
        /// Baseline thresholds keyed by level. It holds only the levels the device returned, so it
        /// may be read only for enabled levels.
        /// </summary>
        private Dictionary<BLConsts.MobilityLevels, int> _thresholdsList;
        private bool _isEnabledThresholdA;
        private bool _isEnabledThresholdB;
        private bool _isEnabledThresholdC;
        private bool _isEnabledThresholdD;
        private readonly IConfigurationPagesService _configurationPagesService;

        public RssHoSyncLossThresholdViewModel(IBtsSector bts)
            : base(bts)
        {
            // The subscription made here lasts until Dispose removes it.
            _configurationPagesService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IConfigurationPagesService>();
            _configurationPagesService.OnMobilityRegistrationFinished += ConfigurationPagesServiceOnOnMobilityRegistrationFinished;
        }

        private void ConfigurationPagesServiceOnOnMobilityRegistrationFinished()
        {
            // Availability is refreshed here. A level that becomes enabled takes its device value,
            // and levels that were already enabled keep their displayed value.
            InitThresholdsAvailability();
        }

        public int RssThresholdA
        {
            get { return _rssThresholdA; }
            set
            {
                _rssThresholdA = value;
                NotifyOfPropertyChange(() => RssThresholdA);
            }
        }

        public int RssThresholdB
        {
            get { return _rssThresholdB; }
            set
            {
                _rssThresholdB = value;
                NotifyOfPropertyChange(() => RssThresholdB);
            }
        }

        public int RssThresholdC
        {
            get { return _rssThresholdC; }
            set
            {
                _rssThresholdC = value;
                NotifyOfPropertyChange(() => RssThresholdC);
            }
        }

        public int RssThresholdD
        {
            get { return _rssThresholdD; }
            set
            {
                _rssThresholdD = value;
                NotifyOfPropertyChange(() => RssThresholdD);
            }
        }

        public int RssSynclossInterval
        {
            get { return _rssThresholdInterval; }
            set
            {
                _rssThresholdInterval = value;
                NotifyOfPropertyChange(() => RssSynclossInterval);
            }
        }

        public int MaxRssThresholdRange
        {
            get { return MAX_THRESHOLD; }
        }

        public int MinRssThresholdRange
        {
            get { return MIN_THRESHOLD; }
        }

        /// <summary>
        /// Example: the interval is unchanged and A is enabled with a baseline of -70. Setting
        /// RssThresholdA to -65 makes this true. Editing a disabled level never does.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (RssSynclossInterval == _rssThresholdIntervalInit &&
                    (!IsEnabledThresholdA || RssThresholdA == _thresholdsList[BLConsts.MobilityLevels.A]) &&
                    (!IsEnabledThresholdB || RssThresholdB == _thresholdsList[BLConsts.MobilityLevels.B]) &&
                    (!IsEnabledThresholdC || RssThresholdC == _thresholdsList[BLConsts.MobilityLevels.C]) &&
                    (!IsEnabledThresholdD || RssThresholdD == _thresholdsList[BLConsts.MobilityLevels.D]))
                    return false;
                return true;
            }
        }

        public bool IsEnabledThresholdA
        {
            get { return _isEnabledThresholdA; }
            set
            {
                _isEnabledThresholdA = value;
                NotifyOfPropertyChange(() => IsEnabledThresholdA);
            }
        }

        public bool IsEnabledThresholdB
        {
            get { return _isEnabledThresholdB; }
            set
            {
                _isEnabledThresholdB = value;
                NotifyOfPropertyChange(() => IsEnabledThresholdB);
            }
        }

        public bool IsEnabledThresholdC
        {
            get { return _isEnabledThresholdC; }
            set
            {
                _isEnabledThresholdC = value;
                NotifyOfPropertyChange(() => IsEnabledThresholdC);
            }
        }

        public bool IsEnabledThresholdD
        {
            get { return _isEnabledThresholdD; }
            set
            {
                _isEnabledThresholdD = value;
                NotifyOfPropertyChange(() => IsEnabledThresholdD);
            }
        }
        /// <summary>
        /// Must run before SetData or UpdateInitialValues, which read the baselines it fills.
        /// </summary>
        public void InitData()
        {
            InitThresholds();
            // The displayed interval and its baseline are assigned together, so right after
            // loading IsDirty sees no interval change.
            RssSynclossInterval = _rssThresholdIntervalInit = Model.RssHoMobilityThresholdInterval;
        }

        private void InitThresholds()
        {
            _thresholdsList = IoC.Get<IDataAccess>().Sector.GetHoRssThresholdPerLevel().
                ToDictionary(pair => pair.Key, pair => pair.Value);

            if (_thresholdsList.ContainsKey(BLConsts.MobilityLevels.A))
            {
                RssThresholdA = _thresholdsList[BLConsts.MobilityLevels.A];
                IsEnabledThresholdA = true;
            }
            else
            {
                // A missing level shows -100 and is disabled. IsDirty and the change test in
                // SetData skip it, so this value never needs a baseline entry.
                RssThresholdA = MIN_THRESHOLD;
                IsEnabledThresholdA = false;
            }

            if (_thresholdsList.ContainsKey(BLConsts.MobilityLevels.B))
            {
                RssThresholdB = _thresholdsList[BLConsts.MobilityLevels.B];
                IsEnabledThresholdB = true;
            }
            else
            {
                RssThresholdB = MIN_THRESHOLD;
                IsEnabledThresholdB = false;
            }

            if (_thresholdsList.ContainsKey(BLConsts.MobilityLevels.C))
            {
                RssThresholdC = _thresholdsList[BLConsts.MobilityLevels.C];
                IsEnabledThresholdC = true;
            }
            else
            {
                RssThresholdC = MIN_THRESHOLD;
                IsEnabledThresholdC = false;
            }

            if (_thresholdsList.ContainsKey(BLConsts.MobilityLevels.D))
            {
                RssThresholdD = _thresholdsList[BLConsts.MobilityLevels.D];
                IsEnabledThresholdD = true;
            }
            else
            {
                RssThresholdD = MIN_THRESHOLD;
                IsEnabledThresholdD = false;
            }

        }
        private void InitThresholdsAvailability()
        {
            // The baseline is replaced with fresh device values. Levels that stay enabled now
            // compare the user's displayed value against the new device value.
            _thresholdsList = IoC.Get<IDataAccess>().Sector.GetHoRssThresholdPerLevel().
                ToDictionary(pair => pair.Key, pair => pair.Value);

            // These checks use the enabled flags from before the refresh, so they must run before
            // the flags are recomputed below. A level that disappears keeps its displayed value
            // but becomes disabled.
            if (!IsEnabledThresholdA && _thresholdsList.ContainsKey(BLConsts.MobilityLevels.A))
            {
                RssThresholdA = _thresholdsList[BLConsts.MobilityLevels.A];
            }
            if (!IsEnabledThresholdB && _thresholdsList.ContainsKey(BLConsts.MobilityLevels.B))
            {
                RssThresholdB = _thresholdsList[BLConsts.MobilityLevels.B];
            }
            if (!IsEnabledThresholdC && _thresholdsList.ContainsKey(BLConsts.MobilityLevels.C))
            {
                RssThresholdC = _thresholdsList[BLConsts.MobilityLevels.C];
            }
            if (!IsEnabledThresholdD && _thresholdsList.ContainsKey(BLConsts.MobilityLevels.D))
            {
                RssThresholdD = _thresholdsList[BLConsts.MobilityLevels.D];
            }

            IsEnabledThresholdA = _thresholdsList.ContainsKey(BLConsts.MobilityLevels.A);
            IsEnabledThresholdB = _thresholdsList.ContainsKey(BLConsts.MobilityLevels.B);
            IsEnabledThresholdC = _thresholdsList.ContainsKey(BLConsts.MobilityLevels.C);
            IsEnabledThresholdD = _thresholdsList.ContainsKey(BLConsts.MobilityLevels.D);
        }

        /// <summary>
        /// Update the initial values after set
        /// </summary>
        internal void UpdateInitialValues()
        {
            // Only enabled levels are copied. Their keys came from the dictionary, so the indexer
            // overwrites existing entries and IsDirty returns false afterwards.
            if (IsEnabledThresholdA)
            {
                _thresholdsList[BLConsts.MobilityLevels.A] = RssThresholdA;
            }

            if (IsEnabledThresholdB)
            {
                _thresholdsList[BLConsts.MobilityLevels.B] = RssThresholdB;
            }

            if (IsEnabledThresholdC)
            {
                _thresholdsList[BLConsts.MobilityLevels.C] = RssThresholdC;
            }

            if (IsEnabledThresholdD)
            {
                _thresholdsList[BLConsts.MobilityLevels.D] = RssThresholdD;
            }

            _rssThresholdIntervalInit = RssSynclossInterval;
        }

        internal void SetData()
        {
            // The interval is written on its own and only when it differs from its baseline.
            if (RssSynclossInterval != _rssThresholdIntervalInit)
            {
                Model.SetAttributeData(MibAttributes.HbsRssHoMobilityInterval, RssSynclossInterval, 0);
            }

            // Any changed enabled level triggers one write containing all four levels. Disabled
            // levels go out with whatever they display, for example -100 when InitThresholds did
            // not find them.
            if ((IsEnabledThresholdA && RssThresholdA != _thresholdsList[BLConsts.MobilityLevels.A]) ||
                (IsEnabledThresholdB && RssThresholdB != _thresholdsList[BLConsts.MobilityLevels.B]) ||
                (IsEnabledThresholdC && RssThresholdC != _thresholdsList[BLConsts.MobilityLevels.C]) ||
                (IsEnabledThresholdD && RssThresholdD != _thresholdsList[BLConsts.MobilityLevels.D]))
            {
                var thresholdsPerLevel = new Dictionary<BLConsts.MobilityLevels, int>
                {{BLConsts.MobilityLevels.A, RssThresholdA},
                {BLConsts.MobilityLevels.B, RssThresholdB},
                {BLConsts.MobilityLevels.C, RssThresholdC},
                {BLConsts.MobilityLevels.D, RssThresholdD}};

                // This does not move the baseline. UpdateInitialValues must be called afterwards,
                // or IsDirty keeps reporting the written values as changes.
                IoC.Get<IDataAccess>().Sector.SetHoRssThresholdPerLevel(thresholdsPerLevel);
            }
        }

        public override void Dispose()
        {
            // The service keeps a delegate to this instance until the handler is removed, so
            // without this the service would keep calling the disposed view model.
            _configurationPagesService.OnMobilityRegistrationFinished -= ConfigurationPagesServiceOnOnMobilityRegistrationFinished;
            base.Dispose();
        }
    }
}
