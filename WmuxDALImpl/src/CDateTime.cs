/*
 * Device date and time settings: an NTP server address, an offset and the current date and time.
 * They are serialized under the contract name "DateTime" with an empty namespace. Only
 * RealDateTime raises change notifications, and Clone copies all three values.
 */
using System;
using System.Runtime.Serialization;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name="DateTime", Namespace="")]
    [KnownType(typeof(System.DateTime))]
    public class CDateTime : LogoFX.Data.Model, IDateTime
    {
        #region Properties

        [DataMember]
        public string IpNtpServer { get; set; }
        
        [DataMember]
        public int Offset { get; set; }

        /// <summary>
        /// The DataMember sits on the property, so deserialization calls the internal setter and
        /// raises the change notification.
        /// </summary>
        [DataMember]
        public DateTime RealDateTime
        {
            get { return m_realDateTime; }
            internal set
            {
                m_realDateTime = value;
                OnPropertyChanged(() => RealDateTime);
            }
        }
        #endregion

        #region methods

        public IDateTime Clone()
        {
            return new CDateTime { IpNtpServer = IpNtpServer, Offset = Offset, RealDateTime = RealDateTime };
        }

        #endregion
        #region Members

        DateTime m_realDateTime;

        #endregion
    }
}
