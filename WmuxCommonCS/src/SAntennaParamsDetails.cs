namespace WmuxCommonCS
{
    #region SAntennaParamsDetails

    /// <summary>
    /// This structure stores snmp antenna indexes
    /// </summary>
    public struct SAntennaParamsDetails
    {
        /// <summary>
        /// Antenna Gain snmp index
        /// </summary>
        public int AntennaGain;
        /// <summary>
        /// Feeder Loss snmp index
        /// </summary>
        public int FeederLoss;
        /// <summary>
        /// _maxEIRP snmp index
        /// </summary>
        public int MaxEIRP;
        /// <summary>
        /// Max Antenna Gain snmp index
        /// </summary>
        public int MaxAntennaGain;
        /// <summary>
        /// Min Antenna Gain snmp index
        /// </summary>
        public int MinAntennaGain;
        /// <summary>
        /// Max Feeder Loss snmp index
        /// </summary>
        public int MaxFeederLoss;
        /// <summary>
        /// Min Feeder Loss snmp index
        /// </summary>
        public int MinFeederLoss;
        /// <summary>
        /// Antenna Gain Supported snmp index
        /// </summary>
        public int AntennaGainSupported;
        /// <summary>
        /// Antenna Type snmp index
        /// </summary>
        public GlobalConsts.eAntennaType AntennaType;
        /// <summary>
        /// Antenna External snmp index
        /// </summary>
        public bool AntennaExternal;

        /// <summary>
        /// TxMode and ConfigStatus are plain ints, so no enum limits their values.
        /// </summary>
        public int AntennaTxMode;// Tx vs. Rx

        public int AntennaConfigStatus;

        /// <summary>
        /// In a new struct every field is zero, false or its enum's zero value until set.
        /// </summary>
        public GlobalConsts.eAntennaConnectionType
            AntennaConnectionType;
        } 
    #endregion
}
