' Two enums nested in the LinkWiz form: one of combinable state flags, and one of validity result
' codes where a second set of names reuses the same numbers.
Imports WmuxBusinessLogicNS
Imports WmuxCommonCSNameSpace
Imports WmuxDALCommonNameSpace
Imports WmuxDALIntefacesNamespace
Imports WMUXSnmpMngNS
Imports XPanderControl

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each member is a distinct single bit (2 through 32), so states can be combined with Or and
    ''' tested with And; no member uses 0 or 1.
    ''' </summary>
    Private Enum eTTCDesiredStates
        eTTCDesiredStateTransparent = &H2
        eTTCDesiredStateLocalLT = &H4
        eTTCDesiredStateRemoteLT = &H8
        eTTCDesiredStateLocalInternal = &H10
        eTTCDesiredStateRemoteInternal = &H20
    End Enum

    'Programable Channel Error Codes
    Public Enum eValidityErrors
        ''' <summary>
        ''' Zero is also the value of an unassigned variable of this type, so an unset result reads
        ''' as eValid.
        ''' </summary>
        eValid = 0
        eUnValidNumberOfChannels = 1
        eInstallationChannelUnChecked = 2
        eOperatingChannelUnChecked = 3
        eChannelOutOfRange = 4
        eManualValidity = 5
        eValidNoChange = 6
        eGeneralError = 7
        eCBWDirty = 8
        eIncompatibleInstallCBW = 9
        '(v6.4.4)
        eETSIWarning = 10
        ' The names reSelectChannel handles the same results by (LinkWiz.ChannelSelection.vb).
        DFSCHANNELS_INCOMPATIBLE_CBW = eIncompatibleInstallCBW
        ''' <summary>
        ''' Each alias is the same number as its target, so VALID_DFSCHANNELS and eCBWDirty both
        ''' compare equal to 8.
        ''' </summary>
        VALID_DFSCHANNELS = eCBWDirty
        VALID_DFSCHANNELS_AUTOMODE = eValidNoChange
        DFSCHANNELS_LIST_NOT_CHANGED = eValid
        OP_CHANNEL_UNCHECKED_INSTALL = eInstallationChannelUnChecked
        OP_CHANNEL_UNCHECKED_CONFIG = eOperatingChannelUnChecked
        GENERAL_FAILURE = eGeneralError
        ONE_CHANNEL_AVAILABLE = eUnValidNumberOfChannels
        VALID_MANUAL_MODE = eManualValidity
        NOT_VALID_DFSCHANNELS = eChannelOutOfRange
    End Enum

End Class
