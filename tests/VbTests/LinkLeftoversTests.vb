Imports System.IO
Imports System.Threading
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit

''' <summary>
''' The rest of the link screen on the 1000-series link (issue 26): the configuration dialog's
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
    ''' A line loopback chosen on the local site's E1/T1 ports (Select Maximum, then Line) is set on
    ''' the unit by OK. The unit is the link's master and offers Ethernet with its two active trunks.
    ''' </summary>
    <Fact>
    Public Sub LoopbackChosenIsSetOnTheUnit()
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        m_link.Unit.Set("winlink1000IduTdmLoopbackConfig.0", CInt(GlobalConsts.eLoopback.eLoopbackNormal).ToString())
        m_link.Unit.Set("winlink1000IduTdmLoopbackConfig.1", CInt(GlobalConsts.eLoopback.eLoopbackNormal).ToString())
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.ActiveService IsNot Nothing AndAlso Link.LocalSiteReflector.LoopbackTable.Count = 2), "the active service is known")
        Dim loopback As frmLoopback2000 = Nothing
        m_link.Post(Sub()
                        loopback = New frmLoopback2000(False)
                        loopback.ShowDialog()
                    End Sub)
        Try
            Assert.True(m_link.WaitFor(Function() loopback IsNot Nothing AndAlso loopback.Visible AndAlso loopback.Enabled, 60))
            m_link.Ui(Sub()
                          LinkSeries2000Tests.Member(Of ToolStripMenuItem)(loopback, "tlsMnuItmSelectLocal").PerformClick()
                          LinkSeries2000Tests.Member(Of ToolStripMenuItem)(loopback, "mnuItmLineLocal").PerformClick()
                      End Sub)
            m_link.Post(Sub() LinkSeries2000Tests.Member(Of Button)(loopback, "cmdOk").PerformClick())
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000IduTdmLoopbackConfig.0") = CInt(GlobalConsts.eLoopback.line).ToString(), 30), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
            ' The collection's other tests run on the unit as it was (a lone slave ODU).
            For Each name As String In {"winlink1000OduAirMstrSlv", "winlink1000IduSrvEthAvailable", "winlink1000IduAdmProductType", "winlink1000IduTdmLoopbackConfig.0", "winlink1000IduTdmLoopbackConfig.1"}
                m_link.Unit.Set(name, "0")
            Next
            m_link.Unit.Set("winlink1000IduAdmHwRev", "")
            m_link.Unit.Set("winlink1000IduAdmSwRev", "")
        End Try
    End Sub
End Class
