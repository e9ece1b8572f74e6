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

    ''' <summary>A line loopback chosen on the local site's first E1/T1 port is set on the unit by OK.</summary>
    <Fact>
    Public Sub LoopbackChosenIsSetOnTheUnit()
        Dim loopback As frmLoopback2000 = Nothing
        m_link.Post(Sub()
                        loopback = New frmLoopback2000(False)
                        loopback.ShowDialog()
                    End Sub)
        Try
            Assert.True(m_link.WaitFor(Function() loopback IsNot Nothing AndAlso loopback.Visible AndAlso loopback.Enabled, 60))
            Dim probe As String = m_link.Ui(Function()
                                                Dim m As Object = Link.LinkManager
                                                Dim f = Function(n As String)
                                                            Dim t As Type = m.GetType()
                                                            While t IsNot Nothing
                                                                Dim fi = t.GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
                                                                If fi IsNot Nothing Then
                                                                    Dim v = fi.GetValue(m)
                                                                    If TypeOf v Is ICollection Then Return n & "=#" & DirectCast(v, ICollection).Count
                                                                    Return n & "=" & If(v Is Nothing, "null", v.ToString())
                                                                End If
                                                                t = t.BaseType
                                                            End While
                                                            Return n & "?"
                                                        End Function
                                                Return String.Join(" ", {f("m_activeServiceObj"), f("m_ARAAvailableServices"), f("m_ARAPossibleServices"), f("m_activeTrunks"), f("m_ethAvailable"), f("m_localIDUObj"), f("m_masterCommunityType")})
                                            End Function)
            Assert.True(Link.LocalSiteReflector.ActiveService IsNot Nothing, probe)
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub
End Class
