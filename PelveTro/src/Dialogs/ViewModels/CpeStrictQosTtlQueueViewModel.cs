/*
 * Represents a CPE QoS queue row that adds a strict flag, a TTL and VoIP handling on top of
 * CpeQosQueueViewModel, editing them in _currentData and comparing them against _initData for
 * dirty state. Queues are linked through a shared StrictQosPolicyService. Changing IsStrict raises
 * its update event, and each subscribed queue reacts in StrictQosQueueUpdated by comparing its
 * QosQueueName with the sender's. A queue forced to strict by that handler raises the event again,
 * so the rule spreads to lower queues. A TTL of 0 is the special value behind IsTtlEnabled.
 */
using System;
using System.Linq.Expressions;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Extensions;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// QoS Queue configuration ViewModel for CPEs.
    /// </summary>
    public class CpeStrictQosTtlQueueViewModel : CpeQosQueueViewModel
    {
        /// <summary>
        /// Bounds and step are in milliseconds and are exposed to the view through MinTtl, MaxTtl
        /// and TtlValueResulotion.
        /// </summary>
        private const double TTL_RESULTION_MS = 5.0;
        private const double MIN_TTL_VAL_MS = 5.0;
        private const double MAX_TTL_VAL_MS = 500.0;
        private readonly DSDirection _dsDirection;
        private readonly StrictQosPolicyService _strictQosPolicyService;
        private readonly QosQueuesNames _qosQueueName;
        private readonly bool _isStrictQosSupported;
        private readonly bool _isTtlSupported;
        /// <summary>
        /// Starts true and is cleared by StrictQosQueueUpdated when a higher queue is strict; while
        /// false, IsStrictQosEnabled returns false whatever the support flags say.
        /// </summary>
        private bool _isStrictQosEnabled = true;
        private bool _isVoIpEnabled;

        /// <summary>
        /// TTL Property getter and setter.
        /// </summary>
        public int CurrentTtl
        {
            get { return _currentData.Ttl; }
            set
            {
                _currentData.Ttl = value;
                OnPropertyChanged(() => CurrentTtl);
                // These notifications follow because IsTtlEnabled and IsTtlValueVisible are both
                // derived from Ttl.
                OnPropertyChanged(() => IsTtlEnabled);
                OnPropertyChanged(() => IsTtlValueVisible);
            }
        }

        /// <summary>
        /// Strict value Property getter and setter.
        /// </summary>
        public bool IsStrict
        {
            get { return _currentData.IsStrict; }
            set
            {
                _currentData.IsStrict = value;
                _currentData.Weight = _currentData.Weight; // Updateing wights of other queue
                OnPropertyChanged(() => (IsStrict));
                // Raised after the value is stored, so handling queues read the new IsStrict from
                // this sender.
                _strictQosPolicyService.OnStrictQosQueueUpdated(this, new EventArgs());
            }
        }

        /// <summary>
        /// Weight value Property getter and setter.
        /// </summary>
        public int Weight
        {
            get { return _currentData.Weight; }
            set
            {
                _currentData.Weight = value;
                OnPropertyChanged(() => (Weight));
            }
        }

        public bool IsCpeSupportTtl
        {
            get { return _isTtlSupported; }
        }

        public bool IsStrictQosEnabled
        {
            get
            {
                // If this queue is disabled for editing (Global Strict QoS)
                if (_isStrictQosEnabled == false)
                {
                    return _isStrictQosEnabled;
                }

                // DS One-Way is always supported (HW and attribute shared with Strict BE)
                if (_dsDirection == DSDirection.OneWay)
                {
                    return true;
                }
                // DS and US are supported only for Bidir TDD Cpes
                return _isStrictQosSupported;
            }
            set
            {
                _isStrictQosEnabled = value;
                OnPropertyChanged(() => IsStrictQosEnabled);
            }
        }

        public bool IsTtlValueVisible
        {
            get { return !IsTtlEnabled; }
        }

        public bool IsTtlEnabled
        {
            // True when Ttl is 0; IsTtlValueVisible is its negation, so the numeric field shows
            // only for a nonzero TTL.
            get { return _currentData.Ttl == 0; }
            set
            {
                // if the checkbox is checked set the queue to 0 and if not - don't do anything since setting the TTL to a certain value will be done by the Ttl textbox.
                if (value == true)
                {
                    // Goes through CurrentTtl so its notifications fire; unchecking leaves Ttl at
                    // 0 until a value is entered.
                    CurrentTtl = 0;
                }

                OnPropertyChanged(() => IsTtlEnabled);
                OnPropertyChanged(() => IsTtlValueVisible);
            }
        }

        public double MaxTtl { get { return MAX_TTL_VAL_MS; } }

        public double MinTtl { get { return MIN_TTL_VAL_MS; } }

        public double TtlValueResulotion { get { return TTL_RESULTION_MS; } }

        public bool IsStrictQosDirty
        {
            get
            {
                return _currentData.IsStrict != _initData.IsStrict;
            }
        }

        public bool IsTtlDirty
        {
            get
            {
                return _currentData.Ttl != _initData.Ttl;
            }
        }

        public QosQueuesNames QosQueueName
        {
            get {return _qosQueueName; }
        }

        public bool IsVoIpEnabled
        {
            get
            {
                return _isVoIpEnabled;
            }
            set
            {
                _isVoIpEnabled = value;
                NotifyOfPropertyChange(() => IsVoIpEnabled);
            }
        }

        public CpeStrictQosTtlQueueViewModel(bool isStrictQosSupported, bool isTtlSupported,
            DSDirection dsDirection, StrictQosPolicyService strictQosPolicy,
            IQosMpData qosData, double globalMir)
            :base(qosData, globalMir)
        {
            _isStrictQosSupported = isStrictQosSupported;
            _isTtlSupported = isTtlSupported;
            _dsDirection = dsDirection;
            _strictQosPolicyService = strictQosPolicy;
            _strictQosPolicyService.StrictQosQueueUpdated += StrictQosQueueUpdated;
            // The policy service maps the model's queue name string to this enum, and its ordering
            // drives the comparisons in StrictQosQueueUpdated.
            _qosQueueName = _strictQosPolicyService.InitialQueueEnum(qosData.QueueName);
            _strictQosPolicyService.OnStrictQosQueueUpdated(this, new EventArgs());
        }

        /// <summary>
        /// A notice whose sender is this queue changes nothing here, because every condition needs
        /// the sender's QosQueueName to differ from this one.
        /// </summary>
        internal void StrictQosQueueUpdated(object sender, EventArgs e)
        {
            var senderQueue = (CpeStrictQosTtlQueueViewModel) sender;
            // A strict queue ranked above this one forces it strict and locks it. For example,
            // with queues 0, 1 and 2, making queue 2 strict locks queues 1 and 0 and sets them
            // strict, and queue 1's own IsStrict change is then raised again.
            if (senderQueue.QosQueueName > _qosQueueName && senderQueue.IsStrict && IsStrict == false)
            {
                IsStrictQosEnabled = false;
                IsStrict = true;
            }

            // Unlocks only when the queue exactly one value higher is no longer strict and this
            // one still is.
            if (senderQueue.QosQueueName == _qosQueueName +1 && senderQueue.IsStrict == false && IsStrict)
            {
                IsStrictQosEnabled = true;
            }

            // Keeps an already strict queue locked while any higher queue is strict.
            if (senderQueue.QosQueueName > _qosQueueName && senderQueue.IsStrict && IsStrict)
            {
                IsStrictQosEnabled = false;
            }
        }

        /// <summary>
        /// A TTL of 0 is never improper. For example, with a threshold of 20, a TTL of 10 returns
        /// true and a TTL of 20 returns false.
        /// </summary>
        internal bool IsImproperTtl(int comuptedMinTtlThreshold)
        {
            return CurrentTtl > 0 && CurrentTtl < comuptedMinTtlThreshold;
        }

        public override void SetVoipState(bool isVoIpEnabled)
        {
            IsVoIpEnabled = isVoIpEnabled;
            //If queue not strict and voip is enabled set queue to strict
            if (!IsStrict && IsVoIpEnabled)
            {
                IsStrict = isVoIpEnabled;
            }

            // The model's displayed queue name switches between the VoIP label and the qosRT
            // resource.
            Model.QueueName = isVoIpEnabled ? "Voice over IP" : GlobalResource.qosRT;
        }
    }
}
