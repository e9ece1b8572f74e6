/*
 * Models an antenna's configuration and power figures as an observable LogoFX model that can clone
 * itself. Gain, feeder loss, realignment settings, band, type, transmit mode, connection type and
 * GPS antenna type are settable. Limits, temperature, configuration status, alignment state and
 * measured powers are read-only, so callers read them but cannot write them through this
 * interface.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALIntefaces
{
    public interface IAntenna : LogoFX.Data.IModel, IClonable<IAntenna>
    {
        #region Properties

        int AntennaGain { get; set; }

        int FeederLoss { get; set; }

        int MaxAntennaGain { get; }

        int MinAntennaGain { get; }

        int Temperature { get; }

        int MinTimeBetwinReAlignment { get; set; }

        bool IsReAlignmentOnStartupEnabled { get; set; }

        int FrequencyBandId { get; set; }

        GlobalConsts.eAntennaType AntennaType { get; set; }

        GlobalConsts.eAntennaTxMode AntennaTxMode { get; set; }

        GlobalConsts.eAntennaConfigStatus AntennaConfigStatus { get; }

        GlobalConsts.eAntennaConnectionType AntennaConnectionType { get; set; }

        GlobalConsts.GpsAntennaTypes GpsAntennaType { get; set; }

        DeviceAlignmentStatuses AntennaAlignmentState { get; }

        AttachedAntennaTypes AttachedAntennaType { get; }

        int MinTxPower { get; }

        int MaxTxPower { get; }

        int CurrentTxPower { get; }

        int TotalTxPower { get; }

        /// <summary>
        /// DesiredTxPower is the only transmit power value that can be written; the minimum,
        /// maximum, current and total powers above are read-only.
        /// </summary>
        int DesiredTxPower { get; set; }

        int MaxEIRP { get; }

        #endregion Properties
    }
}
