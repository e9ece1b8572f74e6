' The Tx clock availability values that LinkWiz polls (TdmParamsData.TxClockAvailable): 0 until the
' unit has reported them, which is also what getTTCAvailableStates returns when nothing was read.
Friend Class CTxTCManager
    Friend Enum eTxTClockAvailability As Integer
        NOT_INITIALIZED = 0
    End Enum
End Class
