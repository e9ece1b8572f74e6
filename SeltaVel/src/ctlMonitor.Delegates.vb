' Written for the build: the delegates that ctlMonitor's handlers re-post themselves with.
Partial Public Class ctlMonitor

    Private Delegate Sub UpdateDeviceMonitorDetailsDelegate(ByVal sender As Object, ByVal e As WmuxBusinessLogic.DeviceMonitorDataUpdatedEventArgs)
    Private Delegate Sub TransitionCompletedDelegate(ByVal sender As Object, ByVal e As WmuxCommonCS.TransitionCompletedEventArgs)

End Class
