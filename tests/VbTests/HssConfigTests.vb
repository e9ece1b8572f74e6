Imports System.Reflection
Imports BraveRo.Forms.HSS
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The configuration dialog's HSS page (011 frmCnfgMilRT2000, 025 HssSiteTabItemControl) under Mono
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
    ''' The HSS page's pulse type (HssSiteTabItemControl.SetHssRfp) is set on the site's reflection object and
    ''' written: the 2000 unit takes it.
    ''' </summary>
    <Fact>
    Public Sub HssApplyWritesThePulseTypeToTheUnit()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim reflector As CODUReflectionObj = Link.LocalSiteReflector
        reflector.HSSDesiredRFPValue = GlobalConsts.eHSSExtPulseTypes.C
        Assert.True(reflector.setObjData(), "the desired pulse type is written")
        Assert.Equal(CInt(GlobalConsts.eHSSExtPulseTypes.C).ToString(), m_link.Unit.Get("winlink1000OduAirHssDesiredExtPulseType"))
    End Sub

    ''' <summary>
    ''' The HSS page's Apply as the user clicks it: with the link down (the states can be chosen only then), HSS
    ''' cleared on the page and Apply clicked, the dialog passes its own checks (the unit's address, link ID and
    ''' channel) and sets the unit's desired HSS state to Monitor Only.
    ''' </summary>
    <Fact>
    Public Sub HssApplyOnTheDialogSetsTheUnitsDesiredState()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAirHssCurrentOpState", CInt(GlobalConsts.eHSSOperatingStates.Active).ToString())
        m_link.Unit.Set("winlink1000OduAirHssDesiredOpState", CInt(GlobalConsts.eHSSOperatingStates.Active).ToString())
        m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eNoLink).ToString())
        Try
            Assert.True(LinkFixture.Eventually(Function() Not Link.LinkManager.LinkAvailable AndAlso
                        Link.LocalSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.Active), "the link is down, HSS active")
            UiScript.RunOnUiThread(
                Sub()
                    Using script As New UiScript()
                        Dim dialog As New frmCnfgMilRT2000(GlobalConsts.eCommunityType.local, False, Nothing)
                        Dim hss As HssSiteTabItemControl = Field(Of HssSiteTabItemControl)(dialog, "hssSiteTabItemControl")
                        script.Add(Function() dialog.Loaded)
                        script.Do(Sub() LinkSeries2000Tests.Member(Of CheckBox)(hss, "chkHSSEnabled").Checked = False)
                        script.Do(Sub() Field(Of Button)(dialog, "cmdApply").PerformClick())
                        script.Add(Function() m_link.Unit.Get("winlink1000OduAirHssDesiredOpState") = CInt(GlobalConsts.eHSSOperatingStates.MonitorOnly).ToString())
                        script.Do(Sub() dialog.Close())
                        script.TimeoutMs = 60000
                        script.Start()
                        dialog.ShowDialog()
                        dialog.Dispose()
                        Report(script)
                    End Using
                End Sub, 90000)
        Finally
            m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
            LinkFixture.Eventually(Function() Link.LinkManager.LinkAvailable)
        End Try
        Assert.Equal(CInt(GlobalConsts.eHSSOperatingStates.MonitorOnly).ToString(), m_link.Unit.Get("winlink1000OduAirHssDesiredOpState"))
    End Sub

    ''' <summary>
    ''' The HSM monitor window (025 HsmMonitorWindow, as the HSS page's Advanced button opens it) shows the master
    ''' site's associated units; the master is here the remote site, whose HSS state 019 reads as the local one's.
    ''' </summary>
    <Fact>
    Public Sub HsmMonitorWindowShowsTheMasterSitesAssociatedUnits()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAirHssCurrentOpState", CInt(GlobalConsts.eHSSOperatingStates.Active).ToString())
        m_link.Unit.Set("winlink1000OduAirHssNumberOfAssociatedCU", "1")
        m_link.Unit.Set("winlink1000OduAirHssAssociatedCUDescription.1", "10.0.0.7,12,1,1000,55,HSC One,1,0,0,30")
        Assert.True(LinkFixture.Eventually(Function() Link.MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.Active),
                    "019 read the master site's HSS state")
        Dim shown As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim window As New HsmMonitorWindow(GlobalConsts.eSites.Master, GlobalConsts.eSites.Master)
                    Dim grid As DataGridView = LinkSeries2000Tests.Member(Of DataGridView)(window, "AssociatedGrid")
                    script.Add(Function() grid.Rows.Cast(Of DataGridViewRow)().Any(Function(r) CStr(r.Cells(0).Value) = "HSC One"))
                    script.Do(Sub() window.Close())
                    script.Start()
                    window.ShowDialog()
                    shown = script.Done AndAlso script.StepError Is Nothing
                    window.Dispose()
                    Report(script)
                End Using
            End Sub, 60000)
        Assert.True(shown, "the window's grid shows the associated unit")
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
