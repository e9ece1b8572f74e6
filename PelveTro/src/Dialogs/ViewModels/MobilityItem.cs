/*
 * Represents one row of a mobility levels table: a level and type with DL and UL resources, a
 * current CPE count, a user-desired count, and limits for editing. The constructor fills limits
 * and resources from one of two default sets. UpdateInitial then snapshots the row into a private
 * copy, and IsDirty compares the desired count against that copy. Only some properties raise
 * change notifications, so UpdateInitial also notifies IsLevelConfigEnabled after Count may have
 * changed.
 */
using System;
using Caliburn.Micro;
using WmuxCommonCS;
using Consts = WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class MobilityItem : PropertyChangedBase
    {
        #region Constructors

        public MobilityItem(bool gen4 = false)
        {
            // gen4 rows start with 10 DL and UL resources, a maximum of 1000 each way, a minimum
            // of 10 and dynamic delay sensitivity. Other rows start with 1 resource each way, a DL
            // maximum of 8, a UL maximum of 63 and a minimum of 1, and keep the default delay
            // sensitivity.
            if (gen4)
            {
                LevelResourceDl = 10;
                LevelResourceUl = 10;
                ResourcesMaximumDl = 1000;
                ResourcesMaximumUl = 1000;
                ResourcesMinimum = 10;
                LevelDelaySensitivity = Consts.HsuDelaySensitivities.DYNAMIC;
            }
            else
            {
                LevelResourceDl = 1;
                ResourcesMaximumDl = 8;
                ResourcesMinimum = 1;
                LevelResourceUl = 1;
                ResourcesMaximumUl = 63;
            }
            // A zero count makes IsLevelConfigEnabled true until a count is assigned.
            Count = 0;
        }
        #endregion Constructors

        #region Parameters
        private MobilityItem _initialValues;
        #endregion Parameters
        #region Initialization

        internal virtual void UpdateInitial(bool gen4 = false)
        {
            // The snapshot copies the identifying fields, resources, counts and delay sensitivity.
            // Its limits come from the constructor defaults for the given gen4 flag, not from this
            // row.
            _initialValues = new MobilityItem(gen4)
            {
                Type = Type,
                LevelId = LevelId,
                LevelResourceDl = LevelResourceDl,
                LevelResourceUl = LevelResourceUl,
                Count = Count,
                DesiredCount = DesiredCount,
                LevelDelaySensitivity = LevelDelaySensitivity
            };
            NotifyOfPropertyChange(() => IsLevelConfigEnabled);
        }

        #endregion Initialization

        public Consts.MobilityLevels LevelId { get; set; }
        public Consts.MobilityTypes Type { get; set; }
        public int LevelResourceDl { get; set; }
        public int Count { get; set; }
        public bool IsDirty
        {
            // Only DesiredCount is compared, so changing resources or Count alone does not make
            // the row dirty. Reading this before UpdateInitial throws, because the snapshot is
            // still null.
            get { return !(DesiredCount == _initialValues.DesiredCount); }
        }

        public bool IsLevelConfigEnabled
        {
            get
            {
                // Levels that already have CPEs cannot be configured. Count raises no notification
                // of its own, so the view learns of this change through UpdateInitial.
                return Count == 0;
            }
        }
        private int _desiredMaximum;

        public int DesiredMaximum
        {
            get { return _desiredMaximum; }
            set
            {
                _desiredMaximum = value;
                NotifyOfPropertyChange(() => DesiredMaximum);
            }

        }
        private int _resourcesMaximumDl;

        public int ResourcesMaximumDl
        {
            get { return _resourcesMaximumDl; }
            set
            {
                _resourcesMaximumDl = value;
                NotifyOfPropertyChange(() => ResourcesMaximumDl);
            }
        }

        private int _desiredCount;

        public int DesiredCount
        {
            get { return _desiredCount; }
            set
            {
                _desiredCount = value;
                NotifyOfPropertyChange(() => DesiredCount);
            }
        }

        private int _resourcesMinimum;

        public int ResourcesMinimum
        {
            get { return _resourcesMinimum; }
            set
            {
                _resourcesMinimum = value;
                NotifyOfPropertyChange(() => ResourcesMinimum);
            }
        }

        /// <summary>
        /// A plain auto-property with no change notification, like LevelResourceDl and Count, so a
        /// bound view is not told when it changes.
        /// </summary>
        public int LevelResourceUl
        {
            get;
            set;
        }

        public Consts.HsuDelaySensitivities LevelDelaySensitivity { get; set; }


        private int _resourcesMaximumUl;

        public int ResourcesMaximumUl
        {
            get { return _resourcesMaximumUl; }
            set
            {
                _resourcesMaximumUl = value;
                NotifyOfPropertyChange(() => ResourcesMaximumUl);
            }
        }

        public ISupportBts SupportHbs { get; set; }
    }
}
