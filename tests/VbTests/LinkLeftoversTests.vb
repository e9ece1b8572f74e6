Imports System.IO
Imports System.Threading
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit

''' <summary>
''' The rest of the link screen on the 1000-series link: the configuration dialog's
''' backup and the live monitor's Ethernet rates, against the unit stand-in with frmMDI hosted.
''' </summary>
<Collection("SeltaVel link")>
Public Class LinkLeftovers1000Tests
    Private ReadOnly m_link As SeltaVelLink

    Public Sub New(ByVal link As SeltaVelLink)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The 1000 configuration dialog's Backup writes the backup file it was given.</summary>
    <Fact>
    Public Sub ConfigurationBackupWritesAFile()
        Dim dialog As frmCnfgMilRT = m_link.OpenFromMenu(Of frmCnfgMilRT)(Function() m_link.Screen.mnuCfgRtLocal)
        Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
        Dim file As String = Path.Combine(Path.GetTempPath(), "link1000.backup")
        IO.File.Delete(file)
        m_link.Post(Sub() LinkSeries2000Tests.Member(Of MenuItem)(dialog, "mnuFileBackup").PerformClick())
        Assert.True(m_link.WaitFor(Function()
                                       If Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm") Then Return False
                                       LinkSeries2000Tests.Member(Of ComboBox)(dialog.sfdSave, "fileNameComboBox").Text = file
                                       LinkSeries2000Tests.Member(Of Button)(dialog.sfdSave, "openSaveButton").PerformClick()
                                       Return True
                                   End Function))
        Try
            Assert.True(m_link.WaitFor(Function() IO.File.Exists(file), 90), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>The monitor shows the local unit's Ethernet rate from the counters it reports.</summary>
    <Fact>
    Public Sub MonitorShowsTheLocalEthernetRate()
        Dim counting As Boolean = True
        Dim counter As New Thread(Sub()
                                      Dim tick As Long = 1
                                      While counting
                                          m_link.Unit.Set("winlink1000OduAirTotalFrames", (tick * 1000).ToString())
                                          m_link.Unit.Set("winlink1000OduBridgeTpPortInBytes", (tick * 250000).ToString())
                                          m_link.Unit.Set("winlink1000OduBridgeTpPortOutBytes", (tick * 125000).ToString())
                                          tick += 1
                                          Thread.Sleep(500)
                                      End While
                                  End Sub) With {.IsBackground = True}
        counter.Start()
        Try
            Dim rate As String = Nothing
            Assert.True(m_link.WaitFor(Function()
                                           Dim view As ListView = DirectCast(m_link.Screen.Controls.Find("EthView", True).Single(), ListView)
                                           rate = view.Items(0).SubItems(2).Text
                                           Return rate <> "" AndAlso rate <> "--"
                                       End Function, 60), "local Rx " & rate)
        Finally
            counting = False
        End Try
    End Sub
End Class

<Collection("SeltaVel link 2000")>
Public Class LinkLeftovers2000Tests
    Private ReadOnly m_link As SeltaVelLink2000

    Public Sub New(ByVal link As SeltaVelLink2000)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>
    ''' A line loopback chosen on both sites' E1/T1 ports (Select Maximum, then Line) is set on both ends
    ''' by OK. The unit is the link's master (its far end the slave) and offers Ethernet with its two active trunks.
    ''' </summary>
    <Fact>
    Public Sub LoopbackChosenIsSetOnTheUnit()
        Dim ports As String() = {"winlink1000IduTdmLoopbackConfig.0", "winlink1000IduTdmLoopbackConfig.1"}
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        For Each port As String In ports
            m_link.Unit.Set(port, CInt(GlobalConsts.eLoopback.eLoopbackNormal).ToString())
            m_link.Unit.SetRemote(port, CInt(GlobalConsts.eLoopback.eLoopbackNormal).ToString())
        Next
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.ActiveService IsNot Nothing AndAlso Link.LocalSiteReflector.LoopbackTable.Count = 2), "the active service is known")
        Dim loopback As frmLoopback2000 = Nothing
        m_link.Post(Sub()
                        loopback = New frmLoopback2000(False)
                        loopback.ShowDialog()
                    End Sub)
        Try
            Assert.True(m_link.WaitFor(Function() loopback IsNot Nothing AndAlso loopback.Visible AndAlso loopback.Enabled, 60))
            m_link.Ui(Sub()
                          For Each item As String In {"tlsMnuItmSelectLocal", "mnuItmLineLocal", "tlsMnuItmSelectRemote", "mnuItmLineRemote"}
                              LinkSeries2000Tests.Member(Of ToolStripMenuItem)(loopback, item).PerformClick()
                          Next
                      End Sub)
            m_link.Post(Sub() LinkSeries2000Tests.Member(Of Button)(loopback, "cmdOk").PerformClick())
            Dim line As String = CInt(GlobalConsts.eLoopback.line).ToString()
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get(ports(0)) = line AndAlso m_link.Unit.GetRemote(ports(0)) = line, 30), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
            ' The collection's other tests run on the unit as it was (a master ODU without IDU).
            For Each name As String In {"winlink1000IduSrvEthAvailable", "winlink1000IduAdmProductType", ports(0), ports(1)}
                m_link.Unit.Set(name, "0")
            Next
            m_link.Unit.Set("winlink1000IduAdmHwRev", "")
            m_link.Unit.Set("winlink1000IduAdmSwRev", "")
        End Try
    End Sub
End Class

<Collection("SeltaVel link 2000 down")>
Public Class LinkDown2000Tests
    Private ReadOnly m_link As SeltaVelLink2000Down

    Public Sub New(ByVal link As SeltaVelLink2000Down)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>On a link that has not come up since the login, the site configuration's Apply writes the unit (its name).</summary>
    <Fact>
    Public Sub SiteConfigurationApplyWritesTheUnit()
        ' The dialog lists the unit's channels as they stand when it opens (each 0 until read), and Apply checks the chosen one.
        Assert.True(m_link.WaitFor(Function() Not Link.FrequencyManager.GetDefaultFrequencies(GlobalConsts.eCommunityType.eLocal).Contains("0"), 60), "the unit's channels read")
        Dim dialog As frmCnfgMilRT2000 = m_link.OpenFromMenu(Of frmCnfgMilRT2000)(Function() m_link.Screen.mnuCfgRtLocal)
        Try
            Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
            m_link.Ui(Sub() LinkSeries2000Tests.Member(Of Control)(dialog, "txtSysName").Text = "Unit Two")
            m_link.Post(Sub() LinkSeries2000Tests.Member(Of Button)(dialog, "cmdApply").PerformClick())
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("sysName") = "Unit Two", 30), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>
    ''' The site configuration's Apply reports a failure when the unit refuses the system contact, also when the
    ''' time server changed with it is taken.
    ''' </summary>
    <Fact>
    Public Sub SiteConfigurationApplyReportsARefusedSystemContact()
        Dim messages As List(Of String) = ApplyWithARefusal("sysContact", "winlink1000OduAgnNTPCfgTimeServerIP", "192.0.2.2",
                                                            Sub(dialog)
                                                                LinkSeries2000Tests.Member(Of Control)(dialog, "txtSysContact").Text = "Night desk"
                                                                LinkSeries2000Tests.Member(Of Control)(dialog, "txtDTNTP").Text = "192.0.2.2"
                                                            End Sub)
        Assert.Contains(GlobalConsts.WmuxFail2Save, messages)
    End Sub

    ''' <summary>
    ''' The site configuration's Apply reports a failure when the unit refuses a new VLAN ID, also when the new
    ''' priority applied with it (VLAN staying enabled) is taken.
    ''' </summary>
    <Fact>
    Public Sub SiteConfigurationApplyReportsARefusedVlanId()
        Dim messages As List(Of String) = ApplyWithARefusal("winlink1000OduAdmVlanID", "winlink1000OduAdmVlanPriority", "5",
                                                            Sub(dialog)
                                                                Assert.True(LinkSeries2000Tests.Member(Of CheckBox)(dialog, "m_VLANEnabled").Checked, "VLAN enabled as the unit has it")
                                                                LinkSeries2000Tests.Member(Of Control)(dialog, "m_VLANId").Text = "20"
                                                                LinkSeries2000Tests.Member(Of Control)(dialog, "m_VLANPriority").Text = "5"
                                                            End Sub)
        Assert.Contains(GlobalConsts.WmuxFail2Save, messages)
    End Sub

    ''' <summary>
    ''' Opens the local site configuration, makes the user's edits, has the unit refuse the object named and clicks
    ''' Apply; waits until the unit holds the value given of the other object changed (when one is named) and the
    ''' Apply has ended, and returns the messages shown meanwhile. The unit takes the object again before the
    ''' dialog closes.
    ''' </summary>
    Private Function ApplyWithARefusal(ByVal refused As String, ByVal taken As String, ByVal value As String, ByVal edit As Action(Of Form)) As List(Of String)
        Assert.True(m_link.WaitFor(Function() Not Link.FrequencyManager.GetDefaultFrequencies(GlobalConsts.eCommunityType.eLocal).Contains("0"), 60), "the unit's channels read")
        Dim dialog As frmCnfgMilRT2000 = m_link.OpenFromMenu(Of frmCnfgMilRT2000)(Function() m_link.Screen.mnuCfgRtLocal)
        m_link.Unit.Refuse(refused, True)
        Try
            Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
            m_link.Ui(Sub() edit(dialog))
            m_link.Messages.Clear()
            m_link.Post(Sub() LinkSeries2000Tests.Member(Of Button)(dialog, "cmdApply").PerformClick())
            If taken IsNot Nothing Then
                Assert.True(m_link.WaitFor(Function() m_link.Unit.Get(taken) = value, 60), taken & " " & m_link.Unit.Get(taken) & "; " & String.Join(" | ", m_link.Messages))
            End If
            ' The Apply has ended once the dialog is enabled again and no message of it is open.
            Thread.Sleep(2000)
            Assert.True(m_link.WaitFor(Function() dialog.Enabled AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible), 60), "the Apply ended")
            Thread.Sleep(2000)
            Return m_link.Ui(Function() New List(Of String)(m_link.Messages))
        Finally
            m_link.Unit.Refuse(refused, False)
            m_link.CloseDialogs()
        End Try
    End Function
End Class

''' <summary>The main screen of a 2000-series link that has not come up since the login: the unit, master, reports no link.
''' It tags with VLAN 10 (priority 1).</summary>
Public NotInheritable Class SeltaVelLink2000Down
    Inherits SeltaVelLink

    Public Sub New()
        MyBase.New(False, "odu2KIntegratedAntenna", "20", "97", "192.0.2.30", "winlink1000OduAirMstrSlv=1",
                   "winlink1000OduAirSesState=" & CInt(GlobalConsts.eLinkStatus.eNoLink), "winlink1000OduAdmVlanID=10", "winlink1000OduAdmVlanPriority=1")
    End Sub
End Class

<CollectionDefinition("SeltaVel link 2000 down")>
Public Class SeltaVelLink2000DownCollection
    Implements ICollectionFixture(Of SeltaVelLink2000Down)
End Class
