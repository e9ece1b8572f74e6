// Small types of the upgrade devices (SwuSnmpBasedDeviceBase, SwuDeviceCpe) that no file
// declared, written from their callers.
namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>The band an upgrade device runs on (only its id is read): the device models' band.</summary>
    public class CBandSwu : WmuxDALImpl.CBand
    {
    }

    /// <summary>Admin state of a combo band (ComboBandAdminState): 1 = on, as the device models read it.</summary>
    public enum ComboBandState
    {
        Off = 0,
        On = 1
    }

    /// <summary>Transmit state of a radio unit band (ComboBandAdminState as the validation reads it).</summary>
    public enum TxOpStatus
    {
        RFUnitTxOpStatusOff = 0,
        RFUnitTxOpStatusOn = 1
    }

    /// <summary>A unit's on/off setting (SrvSync1588TCSupport, SrvSyncESupport).</summary>
    public enum CheckboxStatus
    {
        OFF = 0,
        ON = 1
    }
}
