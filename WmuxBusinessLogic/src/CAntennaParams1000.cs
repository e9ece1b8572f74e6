/*
 * Antenna parameter variant that keeps only the gain and feeder-loss data filled in by the base
 * UpdateData. Its antenna type, transmit mode and configuration status members, and their display
 * texts, throw instead of returning a value. The base type, mode and connection getters, which it
 * does not override, also throw.
 */
namespace WmuxBusinessLogic
{
    using System;

    using WmuxCommonCS;
    using static WmuxCommonCS.GlobalConsts;

    public class CAntennaParams1000 : CAntennaParamsObj
    {
        public override void UpdateAntennaType(eAntennaType p_type)
        {
            throw new Exception("The method or operation is not implemented in WL1000.");
        }

        public override string AntennaTxModeDisplay
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        public override eAntennaConfigStatus AntennaConfigStatus
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }

        public override void UpdateAntennaTxMode(eAntennaTxMode p_mode)
        {
            throw new Exception("The method or operation is not implemented in WL1000.");
        }

        public override string AntennaTypeDisplay
        {
            get { throw new Exception("The method or operation is not implemented in WL1000."); }
        }
    }
}
