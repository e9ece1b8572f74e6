/*
 * Holds per-subscriber QoS settings for data contract serialization: an admin mode, a maximum RT
 * queue weight, upstream and downstream lists of per-queue data, and general MIR values. Clone
 * builds new lists and deep-copies each queue entry, so the copy shares no queue objects with the
 * source.
 */
using System.Collections.Generic;
using LogoFX.Data;
using static WmuxCommonCS.GlobalConsts;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Runtime.Serialization;

namespace WmuxDALImpl
{
    /// <summary>
    /// QoS data related to SU
    /// </summary>
    [DataContract(Name = "QosCpeData", Namespace = "")]
    [KnownType(typeof(QosMpData))]
    [KnownType(typeof(eAdminState))]
    public class QosCpeData : Model, IQosCpeData
    {
        #region Constructors
        public QosCpeData()
        {
            // Lists start empty; 4 is only the initial capacity, not a fixed length.
            QosUpData = new List<IQosMpData>(4);
            QosDownData = new List<IQosMpData>(4);
        }
        #endregion
        #region IClone Member

        public IQosCpeData Clone()
        {
            var retVal = new QosCpeData
            {
                Mode = this.Mode,
                MaximumRtQueueWeight = this.MaximumRtQueueWeight,
                QosUpData = new List<IQosMpData>(),
                QosDownData = new List<IQosMpData>(),
                GeneralUpMir = GeneralUpMir,
                GeneralDownMir = GeneralDownMir,
                VoIpState = VoIpState
            };
            // Each entry is cloned through IClonable<IQosMpData>, so an entry that does not
            // implement it throws InvalidCastException here.
            QosUpData.ForEach(a => retVal.QosUpData.Add(((IClonable<IQosMpData>)a).Clone()));
            QosDownData.ForEach(a => retVal.QosDownData.Add(((IClonable<IQosMpData>)a).Clone()));
            return retVal;
        }

        #endregion
        #region Properties
        [DataMember]
        public eAdminState Mode { get; set; }
        [DataMember]
        public int MaximumRtQueueWeight { get; internal set; }
        [DataMember]
        public List<IQosMpData> QosUpData { get; private set; }
        [DataMember]
        public double GeneralUpMir { get; internal set; }
        [DataMember]
        public List<IQosMpData> QosDownData { get; private set; }
        [DataMember]
        public double GeneralDownMir { get; internal set; }
        [DataMember]
        public bool VoIpState { get; set; }
        #endregion
    }
}
