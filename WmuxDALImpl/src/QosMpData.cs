/*
 * Holds the settings of one QoS queue: type, name, enabled flag, weight, MIR, TTL and strict flag.
 * It is serialized by data contract and bindable through change notifications. Equality and
 * cloning work over these values.
 */
using System;
using LogoFX.Data;
using static WmuxCommonCS.GlobalConsts;
using WmuxCommonCS;
using System.Runtime.Serialization;
using System.Linq.Expressions;
using WmuxDALIntefaces;


namespace WmuxDALImpl
{
    /// <summary>
    /// QoS data related to a single MP
    /// </summary>
    [DataContract(Name = "QosMpData", Namespace = "")]
    [KnownType(typeof(eQoSQueues))]
    public class QosMpData : Model, IQosMpData, IEquatable<IQosMpData>
    {
        private double _mir;
        private int _weight;
        private int _ttl;
        private bool _isStrictQoS;
        private string _queueName;

        /// <summary>
        /// QueueType and IsEnabled have internal setters and raise no change notification, unlike
        /// the other settable values.
        /// </summary>
        [DataMember]
        public eQoSQueues QueueType { get; internal set; }
        [DataMember]
        public string QueueName
        {
            get { return _queueName; }
            set
            {
                _queueName = value;
                NotifyOfPropertyChange(()=>QueueName);
            }
        }
        [DataMember]
        public bool IsEnabled { get; internal set; }
        [DataMember]
        public int Weight
        {
            get { return _weight; }

            set
            {
                // Weight, Mir, Ttl and IsStrict notify on every assignment, even when the value is
                // unchanged.
                _weight = value;
                OnPropertyChanged(() => Weight);
            }
        }
        [DataMember]
        public double Mir
        {
            get { return _mir; }

            set
            {
                _mir = value;
                OnPropertyChanged(() => Mir);
            }
        }
        [DataMember]
        public int Ttl
        {
            get { return _ttl; }

            set
            {
                _ttl = value;
                OnPropertyChanged(() => Ttl);
            }
        }
        [DataMember]
        public bool IsStrict
        {
            get { return _isStrictQoS; }

            set
            {
                _isStrictQoS = value;
                OnPropertyChanged(() => IsStrict);
            }
        }

        /// <summary>
        /// Display names in the order RT, NRT, Controlled, Best Effort, read from the resource
        /// strings once when the type is first used.
        /// </summary>
        public static string[] QueueNames = new[]{
            GlobalResource.qosRT,
            GlobalResource.qosNRT,
            GlobalResource.qosControlled,
            GlobalResource.qosBestEffort
        };

        #region IEquatable member

        /// <summary>
        /// Compares only Weight, Mir, IsStrict and Ttl. Queue type, name, enabled flag and Id are
        /// ignored, so two different queues with equal values count as equal. Mir is compared
        /// exactly as a double, and a null argument throws NullReferenceException.
        /// </summary>
        public bool Equals(IQosMpData other)
        {
            return Weight == other.Weight && Mir == other.Mir &&
                   IsStrict == other.IsStrict && Ttl == other.Ttl;
        }

        #endregion
        #region IClonable Members

        /// <summary>
        /// Id is copied too, so the clone carries the same identity as the source queue.
        /// </summary>
        public IQosMpData Clone()
        {
            return new QosMpData
                       {
                           Id = this.Id,
                           QueueType = this.QueueType,
                           QueueName = this.QueueName,
                           IsEnabled = this.IsEnabled,
                           Weight = this.Weight,
                           Mir = this.Mir,
                           IsStrict = this.IsStrict,
                           Ttl = this.Ttl
                       };
        }

        #endregion
    }
}
