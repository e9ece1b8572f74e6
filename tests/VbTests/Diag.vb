Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit
Imports Xunit.Abstractions

<Collection("Link")>
Public Class Diag
    Private ReadOnly m_link As LinkFixture
    Private ReadOnly m_out As ITestOutputHelper
    Public Sub New(ByVal link As LinkFixture, ByVal output As ITestOutputHelper)
        m_link = link
        m_out = output
    End Sub
    <Fact>
    Public Sub ConfigMonitor()
        m_out.WriteLine("up " & m_link.LinkUp)
        Dim events As New List(Of String)
        AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, Sub(sender As Object, e As TransitionCompletedEventArgs)
                                                                             SyncLock events
                                                                                 events.Add(CInt(e.EventID).ToString() & "@" & DateTime.Now.ToString("ss.fff"))
                                                                             End SyncLock
                                                                         End Sub
        Threading.Thread.Sleep(6000)
        m_out.WriteLine("start config monitor " & DateTime.Now.ToString("ss.fff"))
        Link.LinkManager.StartConfigMonitor(GlobalConsts.eCommunityType.eInvalidCommunity)
        Threading.Thread.Sleep(10000)
        SyncLock events
            m_out.WriteLine("events: " & String.Join(", ", events))
        End SyncLock
        Link.LinkManager.StopConfigMonitor(GlobalConsts.eCommunityType.eBoth)
    End Sub
End Class
