/*
 * Antenna parameter variant that stores antenna type, transmit mode, configuration status and
 * connection type alongside the base gain and feeder-loss data, and turns type and mode into
 * localized display text. UpdateData copies a whole details record in one pass, while
 * UpdateAntennaType and UpdateAntennaTxMode change single values afterwards. The display getters
 * read whatever was stored last.
 */
namespace WmuxBusinessLogic
{
    using WmuxCommonCS;
    using static WmuxCommonCS.GlobalConsts;

    public class CAntennaParams2000 : CAntennaParamsObj
    {
        private eAntennaType m_antennaType;
        private eAntennaTxMode m_antennaTxMode;
        private eAntennaConfigStatus m_antennaConfigStatus;
        private eAntennaConnectionType m_antennaConnectionType;

        /// <summary>
        /// Display texts are read from GlobalResource once per instance, when it is constructed.
        /// </summary>
        private readonly string TX_MODE_NONE = GlobalResource.genTxtNone;
        private readonly string TX_MODE_MIMO = GlobalResource.CPagePanelAntennaGain2000Txt_rbtnMimo;
        private readonly string TX_MODE_DIVERSITY = GlobalResource.CPagePanelAntennaGain2000Txt_rbtnDiversity;

        private readonly string ANT_DUAL = GlobalResource.antDual;
        private readonly string ANT_SINGLE = GlobalResource.antSingle;
        private readonly string ANT_UNDEFINED = GlobalResource.antUndefined;

        public override void UpdateData(SAntennaParamsDetails p_antennaParamsDetails)
        {
            // The base call runs first, so gain, gain limits and the external flag are set before
            // the fields specific to this variant.
            base.UpdateData(p_antennaParamsDetails);
            m_antennaType = p_antennaParamsDetails.AntennaType;

            // A raw mode value with no matching eAntennaTxMode member is stored as eAntModeNone
            // rather than cast through, so AntennaTxModeDisplay then shows the none text.
            if (System.Enum.IsDefined(typeof(eAntennaTxMode), p_antennaParamsDetails.AntennaTxMode))
                m_antennaTxMode = (eAntennaTxMode)p_antennaParamsDetails.AntennaTxMode;
            else
                m_antennaTxMode = eAntennaTxMode.eAntModeNone;

            // In the same way, an unknown configuration status becomes eAntennaConfigNone.
            if (System.Enum.IsDefined(typeof(eAntennaConfigStatus), p_antennaParamsDetails.AntennaConfigStatus))
                m_antennaConfigStatus = (eAntennaConfigStatus)p_antennaParamsDetails.AntennaConfigStatus;
            else
                m_antennaConfigStatus = eAntennaConfigStatus.eAntennaConfigNone;

            m_antennaConnectionType = p_antennaParamsDetails.AntennaConnectionType;
        }

        /// <summary>
        /// Overwrites only the type; the next UpdateData call replaces it again with the value from
        /// the details record.
        /// </summary>
        public override void UpdateAntennaType(eAntennaType p_type)
        {
            m_antennaType = p_type;
        }

        public override void UpdateAntennaTxMode(eAntennaTxMode p_mode)
        {
            m_antennaTxMode = p_mode;
        }

        public override eAntennaType AntennaType
        {
            get { return m_antennaType; }
        }

        public override eAntennaTxMode AntennaTxMode
        {
            get { return m_antennaTxMode; }
        }

        public override string AntennaTxModeDisplay
        {
            get
            {
                string txMode = TX_MODE_NONE;
                
                // Only MIMO and diversity have their own text; eAntModeNone and any other value
                // keep the none text.
                switch (m_antennaTxMode)
                {
                    case eAntennaTxMode.eAntModeMimo:
                        txMode = TX_MODE_MIMO;
                        break;
                    case eAntennaTxMode.eAntModeDiversity:
                        txMode = TX_MODE_DIVERSITY;
                        break;
                }

                return txMode;
            }
        }

        public override eAntennaConfigStatus AntennaConfigStatus
        { 
            get { return m_antennaConfigStatus; }
        }

        public override string AntennaTypeDisplay
        {
            get
            {
                string antennaType = ANT_UNDEFINED;

                // Dual-fed and single-fed get their own text; undefined and any unlisted enum
                // value both yield the undefined text.
                switch (m_antennaType)
                {
                    case eAntennaType.eAntTypeDualFed:
                        antennaType = ANT_DUAL;
                        break;
                    case eAntennaType.eAntTypeSingleFed:
                        antennaType = ANT_SINGLE;
                        break;
                    case eAntennaType.eAntTypeUndefined:
                        antennaType = ANT_UNDEFINED;
                        break;
                }

                return antennaType;
            }
        }

        public override eAntennaConnectionType AntennaConnectionType
        {
            get { return m_antennaConnectionType; }
        }
    }
}
