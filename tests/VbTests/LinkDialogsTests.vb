Imports System.Reflection
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The 2000 link's band, QoS, ring and HSS dialogs (025, issue 27) under Mono and Xvfb, against the
''' SNMP unit stand-in through 019's Link (LinkFixture). Each dialog is opened as frmMDI opens it,
''' and UiScript plays the user.
''' </summary>
<Collection("Link")>
Public Class LinkDialogsTests
    Private ReadOnly m_link As LinkFixture
    Private ReadOnly m_out As ITestOutputHelper

    Public Sub New(ByVal link As LinkFixture, ByVal output As ITestOutputHelper)
        m_link = link
        m_out = output
        link.UseServices()
    End Sub

    ''' <summary>The QoS dialog shows the unit's QoS mode and the ring dialog its ring link mode.</summary>
    <Fact>
    Public Sub QosAndRingDialogsLoadTheUnitsValues()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduSrvQoSMode", CInt(GlobalConsts.eQoSMode.DiffServ).ToString())
        m_link.Unit.Set("winlink1000OduSrvRingLinkMode", "2")
        m_link.Unit.Set("winlink1000OduSrvRingMaxAllowedTimeFromLastRpm", "50")
        m_link.Unit.Set("winlink1000OduSrvRingWTR", "5000")
        Dim mode As Object = Nothing
        Dim ringMode As Object = Nothing
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim qos As New frmQosConfig(GlobalConsts.eCommunityType.LOCAL, False)
                    script.Add(Function()
                                   mode = Field(Of ComboBox)(qos, "cbxQosMode").SelectedValue
                                   Return mode IsNot Nothing AndAlso CInt(mode) = CInt(GlobalConsts.eQoSMode.DiffServ)
                               End Function)
                    script.Do(Sub() qos.Close())
                    script.TimeoutMs = 30000
                    script.Start()
                    qos.ShowDialog()
                    Report(script)
                End Using
                Using script As New UiScript()
                    Dim ring As New frmRingConfiguration(False)
                    script.Add(Function()
                                   ' The combo lists the modes in order: index = mode - 1.
                                   ringMode = Field(Of ComboBox)(ring, "cmbLinkMode").SelectedIndex + 1
                                   Return CInt(ringMode) = 2
                               End Function)
                    script.Do(Sub() ring.Close())
                    script.TimeoutMs = 30000
                    script.Start()
                    ring.ShowDialog()
                    Report(script)
                End Using
            End Sub, 90000)
        Assert.Equal(CInt(GlobalConsts.eQoSMode.DiffServ), CInt(mode))
        Assert.Equal(2, CInt(ringMode))
    End Sub

    Private Sub Report(ByVal script As UiScript)
        If script.Messages.Count > 0 Then m_out.WriteLine("messages: " & String.Join(" | ", script.Messages))
        If script.StepError IsNot Nothing Then m_out.WriteLine(script.StepError.ToString())
    End Sub

    ''' <summary>A control that a form keeps in a private designer field.</summary>
    Private Shared Function Field(Of T)(ByVal form As Object, ByVal name As String) As T
        Return DirectCast(form.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function
End Class
