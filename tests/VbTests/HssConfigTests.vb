Imports System.Reflection
Imports BraveRo.Forms.HSS
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The configuration dialog's HSS page (011 frmCnfgMilRT2000, 025 HssSiteTabItemControl, issue 27) under Mono
''' and Xvfb, with the 2000 unit of LinkFixture reporting HSS in its Active state.
''' </summary>
<Collection("Link")>
Public Class HssConfigTests
    Private ReadOnly m_link As LinkFixture
    Private ReadOnly m_out As ITestOutputHelper

    Public Sub New(ByVal link As LinkFixture, ByVal output As ITestOutputHelper)
        m_link = link
        m_out = output
        link.UseServices()
    End Sub

    ''' <summary>The HSS page loads the unit's HSS state and RFP table: HSS is available and no "Load Failed" is shown.</summary>
    <Fact>
    Public Sub HssPageLoadsTheUnitsHssState()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAirHssCurrentOpState", CInt(GlobalConsts.eHSSOperatingStates.Active).ToString())
        m_link.Unit.Set("winlink1000OduAirHssDesiredOpState", CInt(GlobalConsts.eHSSOperatingStates.Active).ToString())
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.Active AndAlso
                    Link.LocalSiteReflector.HSSState.RFPTableList IsNot Nothing), "019 read the unit's HSS state and RFP table")
        Dim available As Boolean
        Dim messages As String = ""
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim dialog As New frmCnfgMilRT2000(GlobalConsts.eCommunityType.local, False, Nothing)
                    Dim hss As HssSiteTabItemControl = Field(Of HssSiteTabItemControl)(dialog, "hssSiteTabItemControl")
                    script.Add(Function() dialog.Loaded)
                    script.Do(Sub() available = hss.IsHssAvailable)
                    script.Do(Sub() dialog.Close())
                    script.TimeoutMs = 60000
                    script.Start()
                    dialog.ShowDialog()
                    dialog.Dispose()
                    messages = String.Join(" | ", script.Messages)
                    Report(script)
                End Using
            End Sub, 90000)
        Assert.True(available, messages)
        Assert.DoesNotContain(GlobalResource.frmCnfgMilRTMsg_LoadFailed, messages)
    End Sub

    ''' <summary>
    ''' The HSS page's Apply (HssSiteTabItemControl.SetHssOperatingState and SetHssRfp) sets the desired state and
    ''' pulse type on the site's reflection object and writes them: the 2000 unit takes both.
    ''' </summary>
    <Fact>
    Public Sub HssApplyWritesTheDesiredStateAndPulseTypeToTheUnit()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAirHssDesiredOpState", CInt(GlobalConsts.eHSSOperatingStates.MonitorOnly).ToString())
        Dim reflector As CODUReflectionObj = Link.LocalSiteReflector
        reflector.HSSDesiredOperatingState = GlobalConsts.eHSSOperatingStates.Active
        Assert.True(reflector.setObjData(), "the desired HSS state is written")
        reflector.HSSDesiredRFPValue = GlobalConsts.eHSSExtPulseTypes.C
        Assert.True(reflector.setObjData(), "the desired pulse type is written")
        Assert.Equal(CInt(GlobalConsts.eHSSOperatingStates.Active).ToString(), m_link.Unit.Get("winlink1000OduAirHssDesiredOpState"))
        Assert.Equal(CInt(GlobalConsts.eHSSExtPulseTypes.C).ToString(), m_link.Unit.Get("winlink1000OduAirHssDesiredExtPulseType"))
    End Sub

    ''' <summary>
    ''' The HSM monitor's request (025 HsmMonitorWindow: RetrieveHsmMonitorData) has 019 read the site's associated
    ''' units, and the site reports the stage the window's table waits for (RetrieveHssEthernetEhsTableStatus).
    ''' </summary>
    <Fact>
    Public Sub HsmMonitorRequestReadsTheUnitsAssociatedUnits()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAirHssNumberOfAssociatedCU", "1")
        m_link.Unit.Set("winlink1000OduAirHssAssociatedCUDescription.1", "10.0.0.7,12,1,1000,55,HSC One,1,0,0,30")
        Dim tableReported As Boolean
        Dim handler As CDeviceReflection.DataUpdatedEventHandler = Sub(stage) If stage = GlobalConsts.eQueryStages.RetrieveHssEthernetEhsTableStatus Then tableReported = True
        AddHandler Link.LocalSiteReflector.DataUpdated, handler
        Try
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.RetrieveHsmMonitorData, Nothing, GlobalConsts.eCommunityType.Local)
            Assert.True(LinkFixture.Eventually(Function() tableReported AndAlso Link.LocalSiteReflector.HSSState.EthernetHSCes.Any(Function(h) h.Name = "HSC One")),
                        "the associated unit is read and its table stage reported")
        Finally
            RemoveHandler Link.LocalSiteReflector.DataUpdated, handler
        End Try
    End Sub

    Private Sub Report(ByVal script As UiScript)
        If script.Messages.Count > 0 Then m_out.WriteLine("messages: " & String.Join(" | ", script.Messages))
        If script.StepError IsNot Nothing Then m_out.WriteLine(script.StepError.ToString())
    End Sub

    ''' <summary>A control that a VB form keeps in a WithEvents designer member.</summary>
    Private Shared Function Field(Of T)(ByVal form As Object, ByVal name As String) As T
        Return DirectCast(form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function
End Class
