/*
 * A bindable model of one antenna's configuration, limits and live readings. Type, connection
 * type, current and total Tx power, max EIRP, alignment state and temperature raise change
 * notifications; the other properties are plain values. Only the fields marked DataMember and
 * DesiredTxPower take part in data-contract serialization. Clone builds a separate instance from
 * the current values, with some properties left at their defaults.
 */
using System.Runtime.Serialization;

using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALImpl
{
    [DataContract]
    public class CAntenna : LogoFX.Data.Model, IAntenna
    {
        #region Properties

        public GlobalConsts.eAntennaType AntennaType
        {
            get { return m_antennaType; }
            set
            {
                m_antennaType = value;
                // Unlike AntennaTxMode, AntennaGain and FeederLoss, this setter notifies, so views
                // bound to the antenna type refresh when it changes.
                OnPropertyChanged(() => AntennaType);
            }
        }

        public GlobalConsts.eAntennaTxMode AntennaTxMode
        {
            get { return m_antennaTxMode; }
            set{ m_antennaTxMode = value; }
        }

        /// <summary>
        /// There is no setter. The backing field is written only inside this class, which in the
        /// shown code happens only in Clone.
        /// </summary>
        public GlobalConsts.eAntennaConfigStatus AntennaConfigStatus
        {
            get { return m_antennaConfigStatus; }
        }

        public int AntennaGain
        {
            get { return m_antennaGain; }
            set{ m_antennaGain = value; }
        }

        public int FeederLoss
        {
            get { return m_feederLoss; }
            set{ m_feederLoss = value; }
        }
        
        public int MaxAntennaGain
         {
            get{ return m_maxAntennaGain; }
            // Gain limits and Tx power limits have internal setters, so code outside this assembly
            // can read them but not change them.
            internal set{ m_maxAntennaGain = value; }
        }

        public int MinAntennaGain
        {
            get{ return m_minAntennaGain; }
            internal set{ m_minAntennaGain = value; }
        }

        public AttachedAntennaTypes AttachedAntennaType { get; set; }

        public int MinTxPower{ get; internal set; }

        public int MaxTxPower { get; internal set; }

        public int CurrentTxPower
        {
            get
            {
                return m_currentTxPower;
            }
            internal set
            {
                m_currentTxPower = value;
                OnPropertyChanged(() => CurrentTxPower);
            }
        }

        public int TotalTxPower
        {
            get
            {
                return m_totalTxPower;
            }
            internal set
            {
                m_totalTxPower = value;
                OnPropertyChanged(() => TotalTxPower);
            }
        }

        public int MinTimeBetwinReAlignment { get; set; }

        public bool IsReAlignmentOnStartupEnabled { get; set; }

        public int FrequencyBandId { get; set; }

        /// <summary>
        /// DesiredTxPower is the only auto-property in the data contract. MinTxPower, MaxTxPower,
        /// MaxEIRP and TotalTxPower are not serialized.
        /// </summary>
        [DataMember]
        public int DesiredTxPower { get; set; }

        public int MaxEIRP
        {
            get
            {
                return m_maxEIRP;
            }
            internal set
            {
                m_maxEIRP = value;
                OnPropertyChanged(() => MaxEIRP);
            }
        }

        public GlobalConsts.eAntennaConnectionType AntennaConnectionType
        {
            get { return m_antennaConnectionType; }
            set
            {
                m_antennaConnectionType = value;
                OnPropertyChanged(() => AntennaConnectionType);
            }
        }

        public GlobalConsts.GpsAntennaTypes GpsAntennaType{ get; set; }

        public DeviceAlignmentStatuses AntennaAlignmentState
        {
            get { return _antennaAlignmentState; }
            set { _antennaAlignmentState = value; OnPropertyChanged(() => AntennaAlignmentState); }
        }

        public int Temperature
        {
            get
            {
                return _temperature;
            }
            set
            {
                _temperature = value;
                // This property notifies through NotifyOfPropertyChange, while the others in this
                // class use OnPropertyChanged.
                base.NotifyOfPropertyChange(() => Temperature);
            }
        }
        /// <summary>
        /// Tx mode and connection type start as NONE until they are configured. The connection type
        /// field is serialized, but the Tx mode is not.
        /// </summary>
        private GlobalConsts.eAntennaTxMode m_antennaTxMode = GlobalConsts.eAntennaTxMode.NONE;
        [DataMember]
        GlobalConsts.eAntennaConnectionType m_antennaConnectionType = GlobalConsts.eAntennaConnectionType.NONE;

        #endregion

        public CAntenna()
        {
            // A new antenna starts with int.MaxValue as its temperature rather than zero, and it
            // starts as an external attached antenna.
            _temperature = int.MaxValue;
            AttachedAntennaType = AttachedAntennaTypes.ExternalAntenna;
        }


        #region Methods
        public IAntenna Clone()
        {
            // Most values are copied straight into the clone's backing fields, so no notifications
            // fire for them. CurrentTxPower and MaxEIRP go through their setters instead.
            // Temperature, TotalTxPower and AntennaAlignmentState are not copied, so the clone
            // keeps int.MaxValue, zero and the enum's default value for them.
            return new CAntenna()
                {
                    m_antennaGain = this.AntennaGain,
                    m_feederLoss = this.FeederLoss,
                    m_maxAntennaGain = this.MaxAntennaGain,
                    m_minAntennaGain = this.MinAntennaGain,
                    m_antennaType = this.AntennaType,
                    m_antennaTxMode = this.AntennaTxMode,
                    m_antennaConfigStatus = this.AntennaConfigStatus,
                    MinTxPower = this.MinTxPower,
                    MaxTxPower = this.MaxTxPower,
                    DesiredTxPower = this.DesiredTxPower,
                    CurrentTxPower = this.CurrentTxPower,
                    MaxEIRP = this.MaxEIRP,
                    m_antennaConnectionType = this.AntennaConnectionType,
                    GpsAntennaType = this.GpsAntennaType,
                    IsReAlignmentOnStartupEnabled = this.IsReAlignmentOnStartupEnabled,
                    MinTimeBetwinReAlignment=this.MinTimeBetwinReAlignment,
                    FrequencyBandId = this.FrequencyBandId,
                    AttachedAntennaType = this.AttachedAntennaType,
                };
        }

        #endregion

        private DeviceAlignmentStatuses _antennaAlignmentState;
        private GlobalConsts.eAntennaConfigStatus   m_antennaConfigStatus;
        int m_totalTxPower;
        /// <summary>
        /// These private fields carry the data-contract values directly, so current Tx power, gain,
        /// feeder loss and antenna type survive serialization through their fields rather than
        /// their properties.
        /// </summary>
        [DataMember]
        int m_currentTxPower;
        [DataMember]
        int m_antennaGain;
        [DataMember]
        int m_feederLoss;
        int m_maxEIRP;
        int m_maxAntennaGain;
        int m_minAntennaGain;

        [DataMember]
        GlobalConsts.eAntennaType   m_antennaType;
        private int _temperature;
    }
}
