// Written for the build (no file of the project held it): what ctlAntennaGain2000.Changed passes:
// whether the change came from the Tx power or from the antenna type.
using System;

namespace BraveRo
{
    public class AntennaEventArgs : EventArgs
    {
        public AntennaEventArgs(bool p_txPowerChanged, bool p_antennaTypeChanged)
        {
            TxPowerChanged = p_txPowerChanged;
            AntennaTypeChanged = p_antennaTypeChanged;
        }

        public bool TxPowerChanged { get; private set; }
        public bool AntennaTypeChanged { get; private set; }
    }
}
