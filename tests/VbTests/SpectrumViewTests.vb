' Checks that the spectrum view, opened from the main screen's menu on the shared 2000-link
' fixture, charts the unit's two channel readings and that its Start button sets the unit's
' spectrum state to start. It waits until the link has read a stopped state and matching agent
' versions, finds the channel curve by its tag, and always closes the dialogs afterwards.
Imports BraveRo
Imports WmuxBusinessLogic
Imports Xunit
Imports ZedGraph

''' <summary>The spectrum view on the 2000-series link, opened from frmMDI's Tools menu.</summary>
<Collection("SeltaVel link 2000")>
Public Class SpectrumViewTests
    Private ReadOnly m_link As SeltaVelLink2000

    Public Sub New(ByVal link As SeltaVelLink2000)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The chart gets the unit's two scanned channels (their antenna A noise floors), and Start sets the unit to scan.</summary>
    <Fact>
    Public Sub ChartGetsTheUnitsChannelsAndStartSetsTheUnitToScan()
        Assert.True(LinkFixture.Eventually(Function() WmuxBusinessLogic.Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStop AndAlso
                                               WmuxBusinessLogic.Link.RemoteProductId.AgentVersion = WmuxBusinessLogic.Link.LocalProductId.AgentVersion), "the unit's spectrum state is read")
        Dim view As frmSpectrumView = m_link.OpenFromMenu(Of frmSpectrumView)(Function() m_link.Screen.mnuSpectrumView)
        Try
            Dim pane As GraphPane = LinkSeries2000Tests.Member(Of ZedGraphControl)(view, "zedGraphControl1").MasterPane.PaneList(0)
            Dim channels As CurveItem = pane.CurveList(pane.CurveList.IndexOfTag("eChannelBar"))
            ' Points arrive only after the view reads the unit, so the count is polled; on failure
            ' the link's collected messages explain why.
            Assert.True(m_link.WaitFor(Function() channels.Points.Count = 2, 60), String.Join(" | ", m_link.Messages))
            Assert.Equal({-90.0, -85.0}, Enumerable.Range(0, 2).Select(Function(i) channels.Points(i).Y))
            ' The click is posted through the UI message queue, as a user's click would arrive.
            m_link.Post(Sub() LinkSeries2000Tests.Member(Of ToolStripButton)(view, "tlsStart").PerformClick())
            ' The unit keeps the state as the enum's integer in text, so the expected value is
            ' converted the same way.
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000OduAirSpectrumAnalysisOperState") = CInt(CSpectrumAnalysis.eSpectrumOperStates.eStart).ToString()))
        Finally
            ' Closing even after a failed assert leaves no dialog open for the next test in the
            ' collection.
            m_link.CloseDialogs()
        End Try
    End Sub
End Class
