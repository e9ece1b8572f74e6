/*
 * Abstract holder for antenna gain and feeder-loss data shared by the derived antenna variants.
 * UpdateData copies the gain, gain limits, gain-supported value and external flag from a details
 * record and pins the feeder-loss limits to fixed constants; derived classes override it to read
 * more fields. The type, transmit mode and connection getters throw unless a derived class
 * overrides them, so callers must know which variant they hold.
 */
namespace WmuxBusinessLogic
{
    using WmuxCommonCS;    
    using static WmuxCommonCS.GlobalConsts;

    public abstract class CAntennaParamsObj
    {
        protected int m_antennaGain;
        protected double m_feederLoss;
        protected int m_maxAntennaGain;
        protected int m_minAntennaGain;
        protected double m_maxFeederLoss;
        protected double m_minFeederLoss;
        protected int m_antennaGainSupported;
        protected bool m_antennaExternal;

        /// <summary>
        /// Feeder-loss limits are not taken from the details record: every UpdateData call resets
        /// them to 0 and 200, replacing any values set through MinFeederLoss or MaxFeederLoss.
        /// </summary>
        protected const int MAX_FEEDER_LOSS = 200;
        protected const int MIN_FEEDER_LOSS = 0;

        public abstract void UpdateAntennaType(eAntennaType p_type);
        public abstract string AntennaTxModeDisplay { get; }
        public abstract eAntennaConfigStatus AntennaConfigStatus { get; }
        public abstract void UpdateAntennaTxMode(eAntennaTxMode p_mode);
        public abstract string AntennaTypeDisplay { get; }


        public virtual void UpdateData(SAntennaParamsDetails p_antennaParamsDetails)
        {
            m_antennaGain = p_antennaParamsDetails.AntennaGain;

            m_feederLoss = p_antennaParamsDetails.FeederLoss;

            m_maxAntennaGain = p_antennaParamsDetails.MaxAntennaGain;

            m_minAntennaGain = p_antennaParamsDetails.MinAntennaGain;

            m_maxFeederLoss = MAX_FEEDER_LOSS;
            m_minFeederLoss = MIN_FEEDER_LOSS;

            m_antennaGainSupported = p_antennaParamsDetails.AntennaGainSupported;

            m_antennaExternal = p_antennaParamsDetails.AntennaExternal;
        }

        /// <summary>
        /// These three getters throw unless overridden; the 2000 variant overrides all three, the
        /// 1000 variant none.
        /// </summary>
        public virtual eAntennaType AntennaType
        {
            get { throw new System.Exception("The method or operation is not implemented in WL1000."); }
        }
        public virtual eAntennaTxMode AntennaTxMode
        {
            get { throw new System.Exception("The method or operation is not implemented in WL1000."); }
        }
 

        public virtual eAntennaConnectionType AntennaConnectionType
        {
            get { throw new System.Exception("The method or operation is not implemented in WL1000."); }
        }

        /// <summary>
        /// Setters store values as given; nothing here checks the gain against MinAntennaGain and
        /// MaxAntennaGain.
        /// </summary>
        public int AntennaGain
        {
            get { return m_antennaGain; }
            set { m_antennaGain = value; }
        }

        public double FeederLoss
        {
            get { return m_feederLoss; }
            set { m_feederLoss = value; }
        }

        public int MaxAntennaGain
        {
            get { return m_maxAntennaGain; }
            set { m_maxAntennaGain = value; }
        }

        public int MinAntennaGain
        {
            get { return m_minAntennaGain; }
            set { m_minAntennaGain = value; }
        }

        public double MaxFeederLoss
        {
            get { return m_maxFeederLoss; }
            set { m_maxFeederLoss = value; }
        }

        public double MinFeederLoss
        {
            get { return m_minFeederLoss; }
            set { m_minFeederLoss = value; }
        }

        /// <summary>
        /// Outside UpdateData, only code in this assembly can change this value or AntennaExternal.
        /// </summary>
        public int AntennaGainSupported
        {
            get { return m_antennaGainSupported; }
            internal set { m_antennaGainSupported = value; }
        }

        public bool AntennaExternal
        {
            get { return m_antennaExternal; }
            internal set { m_antennaExternal = value; }
        }
    }
}
