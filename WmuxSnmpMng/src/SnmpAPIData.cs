/*
 * Defines the numeric codes for alarm severity and for the trap types of two device families. All
 * values are explicit or follow by implicit increment, so each member's number is fixed by its
 * position or its initializer.
 */
namespace WmuxSnmpMng
{
    public enum eSeverity : int
    {
        None = 0,
        Clear,
        Warning,
        Minor,
        Major,
        /// <summary>
        /// Clear through Major take 1 to 4 by implicit increment, and Unknown is set to 6, so no
        /// member has the value 5.
        /// </summary>
        Unknown = 6
    }

    // WinterLink 1000 traps types as defined in MIB
    public enum eWL1000TrapsType : int
    {
        /// <summary>
        /// Values 0 to 16 are state and DFS events with no alarm or clear pairing.
        /// </summary>
        eTrp1000None = 0,
        eTrp1000TrunkStateChanged = 1,
        eTrp1000LinkUp = 2,
        eTrp1000LinkDown = 3,
        eTrp1000DetectIDU = 4,
        eTrp1000DisconnectIDU = 5,
        eTrp1000MismatchIDU = 6,
        eTrp1000MismatchService = 7,
        eTrp1000TDMClose = 8,
        eTrp1000IncompatibleODUs = 9,
        eTrp1000IncompatibleIDUs = 10,
        eTrp1000IncompatibleOdutowardsIDU = 11,
        eTrp1000DFSProbingChannel = 12,
        eTrp1000DFSRadarDetected = 13,
        eTrp1000DFSTransmittingOnChannel = 14,
        eTrp1000DFSScanningChannels = 15,
        eTrp1000DFSIncompatiblePartner = 16,

        /// <summary>
        /// Alarms sit in the 100 range, and where a clear exists it is the alarm value plus 100,
        /// e.g. tdmServiceAlarm 100 pairs with tdmServiceClear 200.
        /// </summary>
        eTrp1000tdmServiceAlarm = 100,
        eTrp1000ethServiceClosed = 101,
        eTrp1000ethServiceNotPermitted = 102,
        eTrp1000LPChangeLinkPasswordFail = 103,
        eTrp1000LPEncryptionAlarm = 104,
        eTrp1000ExternalAlarmInPort1Alarm = 105,
        eTrp1000ExternalAlarmInPort2Alarm = 106,
        /// <summary>
        /// Ports 3 and 4 take 112 and 113 rather than following 106, and their clears mirror this
        /// at 212 and 213.
        /// </summary>
        eTrp1000ExternalAlarmInPort3Alarm = 112,
        eTrp1000ExternalAlarmInPort4Alarm = 113,
        eTrp1000BitFailedAlarm = 107,
        eTrp1000WrongConfigurationLoadedAlarm = 108,

        eTrp1000tdmServiceClear = 200,
        eTrp1000ethServiceOpened = 201,
        eTrp1000LPLinkPasswordChanged = 203,
        eTrp1000LPEncryptionNormal = 204,
        eTrp1000ExternalAlarmInPort1Clear = 205,
        eTrp1000ExternalAlarmInPort2Clear = 206,
        eTrp1000ExternalAlarmInPort3Clear = 212,
        eTrp1000ExternalAlarmInPort4Clear = 213
    }

    // WinterLink 100 traps as defined in MIB

    public enum eWL100TrapsType : int
    {
        /// <summary>
        /// Values are sparse, so casting an arbitrary trap number to this enum can give a value
        /// with no named member.
        /// </summary>
        eTrp100ColdStart = 0,
        eTrp100DeviceResetting = 1,
        eTrp100RntRegister = 2,
        eTrp100LocalE1StateError = 16,
        eTrp100OpenSession = 22,
        eTrp100CloseSession = 23,
        eTrp100AutoscanFinished = 53,
        eTrp100ProbingChannel = 54,
        eTrp100RadarDetected = 55,
        eTrp100TransmittingOnChannel = 56
    }
}
