using System;
using System.Collections;
using System.Collections.Generic;
using LogoFX.Data;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using System.Linq;
using System.Runtime.Serialization;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    /// <summary>
    /// QoS data related to base station.
    /// </summary>
    [DataContract(Name = "QosBtsData", Namespace = "")]
    [KnownType(typeof(eQoSMode))]
    [KnownType(typeof(IQosPriority))]
    public class QosBtsData : Model, IQosBtsData
    {
        [DataMember]
        public eQoSMode Mode { get; set; }

        [DataMember]
        public IList<IQosPriority> PrioritiesData { get; private set; }
        public bool IsVoIpEnabled { get; set; }
        #region Constructors

        /// <summary>
        /// BS QoS constructor.
        /// </summary>
        public QosBtsData()
        {
            Mode = eQoSMode.eqmEnabled;
            PrioritiesData = new List<IQosPriority>(4);
        }
        #endregion
        #region IClone Member

        public IQosBtsData Clone()
        {
           var retVal = new QosBtsData
            {
                Mode = this.Mode,
                IsVoIpEnabled = this.IsVoIpEnabled
            };
            retVal.PrioritiesData.Clear();
            // The list is copied, but the priority objects in it are shared with the source, not
            // cloned.
            retVal.PrioritiesData.AddRange(this.PrioritiesData.ToList());
            return retVal;
        }

        #endregion
        #region Methods

        public void UpdatePrioritiesFor8()
        {
            //if it's a first time (prioritiesData.Count == 0) , or it previous eight is different then 8 & four prioritiesData,
            //then set the new eight-value prioritiesData list. (otherwise, use the ones that exist in object)
            if (PrioritiesData.Count < 8)
            {
                PrioritiesData.Clear();
                // Queues come in NRT/RT pairs that share one class name, in the order RT, NRT,
                // Controlled, BestEffort.
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqNRT, GlobalResource.qosRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT, GlobalResource.qosRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqNRT1, GlobalResource.qosNRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT1, GlobalResource.qosNRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqNRT2, GlobalResource.qosControlled));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT2, GlobalResource.qosControlled));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqNRT3, GlobalResource.qosBestEffort));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT3, GlobalResource.qosBestEffort));
            }
        }

        public void UpdatePrioritiesFor4()
        {
            //if it's a first time (PrioritiesData.Count == 0) , or it previous eight is different then 8 & four PrioritiesData,
            //then set the new four-value PrioritiesData list. (otherwise, use the ones that exist in object)
            if (PrioritiesData.Count > 4 || PrioritiesData.Count == 0)
            {
                PrioritiesData.Clear();
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT, GlobalResource.qosRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT1, GlobalResource.qosNRT));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT2, GlobalResource.qosControlled));
                PrioritiesData.Add(new QosPriority(eQoSQueues.eqqRT3, GlobalResource.qosBestEffort));
            }
        }

        #endregion
    }
}
