Imports System.Reflection
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The 2000 link's band, QoS, ring and HSS dialogs (025) under Mono and Xvfb, against the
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

    ''' <summary>The QoS dialog shows the unit's QoS mode, weights, priorities and MIR, and OK writes a changed
    ''' weight; the ring dialog shows its ring link mode.</summary>
    <Fact>
    Public Sub QosAndRingDialogsLoadTheUnitsValues()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduSrvQoSMaxRTQuePercent", "100")
        ' The queues' weights 40, 30, 20, 10, their DSCP ranges from 48, 32, 16 and 0, and the RT queue's MIR 8192 (a preset).
        For queue As Integer = 1 To 4
            m_link.Unit.Set("winlink1000OduSrvConfQueWeight." & queue, (50 - 10 * queue).ToString())
            m_link.Unit.Set("winlink1000OduSrvConfDiffservQGroups." & queue, (64 - 16 * queue).ToString())
            m_link.Unit.Set("winlink1000OduSrvConfQueMir." & queue, If(queue = 1, "8192", "0"))
        Next
        m_link.Unit.Set("winlink1000OduSrvQoSMode", CInt(GlobalConsts.eQoSMode.DiffServ).ToString())
        m_link.Unit.Set("winlink1000OduSrvRingLinkMode", "2")
        m_link.Unit.Set("winlink1000OduSrvRingMaxAllowedTimeFromLastRpm", "50")
        m_link.Unit.Set("winlink1000OduSrvRingWTR", "5000")
        Dim mode As Object = Nothing
        Dim shown As String = Nothing
        Dim ringMode As Object = Nothing
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim qos As New frmQosConfig(GlobalConsts.eCommunityType.LOCAL, False)
                    script.Add(Function()
                                   mode = Field(Of ComboBox)(qos, "cbxQosMode").SelectedValue
                                   Return mode IsNot Nothing AndAlso CInt(mode) = CInt(GlobalConsts.eQoSMode.DiffServ)
                               End Function)
                    ' The weights, the priorities' low bounds and the RT queue's MIR; then the BE weight 5 and OK.
                    script.Do(Sub()
                                  shown = String.Join(",", {"nudWeightRt", "nudWeightNRt", "nudWeightCl", "nudWeightBe", "ntxtPriorityLowRt", "ntxtPriorityLowNRt", "ntxtPriorityLowCl", "ntxtPriorityLowBe", "cbxMirRt"}.Select(Function(name) Field(Of Control)(qos, name).Text))
                                  Field(Of NumericUpDown)(qos, "nudWeightBe").Value = 5
                                  Field(Of Button)(qos, "btnOK").PerformClick()
                              End Sub)
                    script.TimeoutMs = 30000
                    script.Start()
                    qos.ShowDialog()
                    qos.Dispose()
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
                    ring.Dispose()
                    Report(script)
                End Using
            End Sub, 90000)
        Assert.Equal(CInt(GlobalConsts.eQoSMode.DiffServ), CInt(mode))
        Assert.Equal("40,30,20,10,48,32,16,0,8192", shown)
        Assert.True(LinkFixture.Eventually(Function() m_link.Unit.Get("winlink1000OduSrvConfQueWeight.4") = "5"), "the changed weight is written")
        Assert.Equal(2, CInt(ringMode))
    End Sub

    ''' <summary>
    ''' The unit has two sub-bands (LinkFixture): 019 reads them for the local site (the band menu's condition), the
    ''' band dialog lists them, and choosing the other one and confirming sets it on the unit.
    ''' </summary>
    <Fact>
    Public Sub ComboBandDialogChangesTheUnitsBand()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        ' The dialog changes the band of a link with an SSID only.
        If m_link.Unit.Get("winlink1000OduAirSSID") = "" Then m_link.Unit.Set("winlink1000OduAirSSID", "LINK2027")
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.SubBandNumber = 2 AndAlso Link.BasicDataObj.Details.SSID <> "" AndAlso
                    Link.LocalSiteReflector.AntennaParamsObj IsNot Nothing AndAlso Link.RemoteSiteReflector.AntennaParamsObj IsNot Nothing), "019 read the local site's sub-bands")
        Dim rows As Integer
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim dialog As New frmComboConfig(False, False)
                    Dim list As ListView = Field(Of ListView)(dialog, "lstComboInfo")
                    script.Add(Function()
                                   rows = list.Items.Count
                                   Return rows = 2 AndAlso Field(Of Button)(dialog, "btnOK").Enabled
                               End Function)
                    script.Do(Sub()
                                  DirectCast(DirectCast(list, CListViewRadio).GetEmbeddedControl(0, 1), RadioButton).Checked = True
                                  script.MessageAnswer = DialogResult.Yes
                                  Field(Of Button)(dialog, "btnOK").PerformClick()
                              End Sub)
                    script.Add(Function() m_link.Unit.Get("winlink1000OduAirComboSwitchSubBand") = "2")
                    ' The stand-in does not restart on the new band: the dialog (disabled while it waits) is closed.
                    script.Do(Sub()
                                  Field(Of ComponentModel.BackgroundWorker)(dialog, "m_worker").CancelAsync()
                                  dialog.Enabled = True
                                  Field(Of Button)(dialog, "btnCancel").PerformClick()
                              End Sub)
                    script.TimeoutMs = 40000
                    script.Start()
                    dialog.ShowDialog()
                    dialog.Dispose()
                    Report(script)
                End Using
            End Sub, 90000)
        Assert.Equal(2, rows)
        Assert.Equal("2", m_link.Unit.Get("winlink1000OduAirComboSwitchSubBand"))
    End Sub

    ''' <summary>
    ''' The forgotten link password: the entry takes the code made from the unit's MAC address (its
    ''' ifPhysAddress, read by 019), encrypted as frmMDI encrypts it for the wizards.
    ''' </summary>
    <Fact>
    Public Sub ForgottenPasswordEntryTakesTheCodeOfTheUnitsMac()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.ODUObj.ODUMacAddress <> ""), "019 read the unit's MAC address")
        Dim accepted As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim entry As New WmuxWizard.frmAlternativeLinkPassword(GlobalConsts.eCommunityType.LOCAL, "Site A", CAESCrypto.EncryptString(Link.LocalSiteReflector.ODUObj.ODUMacAddress), False)
                    script.Do(Sub()
                                  entry.txtAlternativeLinkPassword.Text = CAESCrypto.EncryptString("00 20 A6 12 34 56")
                                  entry.btnOK.PerformClick()
                              End Sub)
                    script.Start()
                    entry.ShowDialog()
                    accepted = entry.ChangedSuccessfully
                    Report(script)
                    entry.Dispose()
                End Using
            End Sub, 60000)
        Assert.True(accepted)
    End Sub

    ''' <summary>The alert 011's site configuration adds for a channel around the ETSI radar band is prompted.</summary>
    <Fact>
    Public Sub AlertThatTheSiteConfigurationAddsIsPrompted()
        Dim prompted As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript(), owner As New Form With {.Text = "Site A"}
                    script.Add(Function()
                                   Dim alert As Form = Application.OpenForms.OfType(Of frmMultAlert)().FirstOrDefault(Function(f) f.Visible)
                                   If alert Is Nothing Then Return False
                                   prompted = True
                                   alert.Close()
                                   Return True
                               End Function)
                    script.TimeoutMs = 15000
                    owner.Show()
                    script.Start()
                    AlertsManager.AddAlert(AlertsManager.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ChannelBandWidthAroundFreqCentralChannelNotAllowedInEtsiCntry)
                    AlertsManager.PromptAlerts(AlertsManager.eSenders.eConfigSiteApply, owner)
                    Report(script)
                End Using
            End Sub, 30000)
        Assert.True(prompted)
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
