Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Caliburn.Micro
Imports Microsoft.Win32
Imports SeltaVel
Imports SnmpUnit
Imports WmuxBusinessLogic
Imports WmuxBusinessLogicCS.Utilites
Imports WmuxCommonCS
Imports WmuxDALIntefaces
Imports WmuxDALIntefaces.DebugTools
Imports Xunit

' Link (019) is process-wide, and each collection of this assembly builds its own link.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' 011 SeltaVel, the link main screen and its dialogs (shared/parts/011.md), under Mono and Xvfb
''' against the SNMP unit stand-in: a 1000-series unit (release 7.95) on a free UDP port of
''' 127.0.0.1, logged in through 019's CBLController as 004 does, and frmMDI hosted in a Form the
''' way 016 hosts it, running on its own UI thread (SeltaVelLink). The tests act on the screen
''' through that thread as a user would: menu clicks, toolbar buttons, typing and Apply.
''' </summary>
<Collection("SeltaVel link")>
Public Class SeltaVelTests
    Private ReadOnly m_link As SeltaVelLink

    Public Sub New(ByVal link As SeltaVelLink)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The provider 004 finds by reflection gives a new controller and a new main screen on each read.</summary>
    <Fact>
    Public Sub ProviderGivesANewControllerAndMainScreenOnEachRead()
        Dim provider As New Ptp2KStandAloneProvider()
        Assert.IsType(Of CUIManager)(provider.UIManager)
        Assert.NotSame(provider.UIManager, provider.UIManager)
        Dim screens As Object() = m_link.Ui(Function() New Object() {provider.MainForm, provider.MainForm})
        Assert.IsType(Of frmMDI)(screens(0))
        Assert.NotSame(screens(0), screens(1))
        m_link.Ui(Sub()
                      DirectCast(screens(0), Control).Dispose()
                      DirectCast(screens(1), Control).Dispose()
                  End Sub)
    End Sub

    ''' <summary>CDialogsHandle lets a dialog open only when none is open.</summary>
    <Fact>
    Public Sub DialogsHandleLetsOneDialogOpenAtATime()
        Using dialogs As New CDialogsHandle()
            Assert.True(dialogs.Alone)
            Assert.True(dialogs.Add("frmPassword"))
            Assert.False(dialogs.Alone)
            Assert.False(dialogs.Add("frmOptions"))
            dialogs.Remove("frmPassword")
            dialogs.Remove("frmOptions")
            Assert.True(dialogs.Alone)
        End Using
    End Sub

    ''' <summary>RunMainForm starts the link; the main screen shows the unit's site name, address and the link's address.</summary>
    <Fact>
    Public Sub MainScreenShowsTheUnitsSiteAndAddress()
        Assert.True(m_link.WaitFor(Function() m_link.Screen.xpRTLocal.Text = "Site A" AndAlso m_link.Screen.lblLLocalIpVal.Text = "192.0.2.10"),
                    "site " & m_link.Ui(Function() m_link.Screen.xpRTLocal.Text))
        Assert.Contains("127.0.0.1", m_link.Ui(Function() String.Join("|", m_link.Screen.sbMain.Panels.Cast(Of StatusBarPanel)().Select(Function(p) p.Text))))
        Assert.True(m_link.Ui(Function() m_link.Screen.mnuCfgRtLocal.Enabled))
    End Sub

    ''' <summary>The live monitor builds its radio panel for the link.</summary>
    <Fact>
    Public Sub MonitorBuildsTheRadioPanel()
        Assert.True(m_link.WaitFor(Function() m_link.Screen.Controls.Find("m_ctlRadioInterface", True).Length = 1))
    End Sub

    ''' <summary>
    ''' The local site configuration (1000 series) shows the unit's values; a location
    ''' typed and applied is set on the unit (Apply passes the channel check of a 7.95 unit against the
    ''' channel list that 019 reads), and the dialog opened again reads it back.
    ''' </summary>
    <Fact>
    Public Sub SiteConfigurationShowsTheUnitAndAppliesTheLocation()
        Assert.True(m_link.WaitFor(Function() Link.FrequencyManager.GetDefaultFrequencies(GlobalConsts.eCommunityType.LOCAL) IsNot Nothing, 60),
                    "019 read the unit's channel list")
        Dim dialog As frmCnfgMilRT = m_link.OpenFromMenu(Of frmCnfgMilRT)(Function() m_link.Screen.mnuCfgRtLocal)
        Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
        Assert.Equal("Unit One", m_link.Ui(Function() dialog.txtSysName.Text))
        Assert.Equal("Site A", m_link.Ui(Function() dialog.txtSysLocation.Text))
        Assert.Equal("192.0.2.10", m_link.Ui(Function() dialog.txtFirstIp.Text))

        m_link.Ui(Sub() dialog.txtSysLocation.Text = "Roof B")
        Assert.True(m_link.Ui(Function() Button(dialog, "cmdApply").Enabled), "Apply enabled by the change")
        m_link.Post(Sub() Button(dialog, "cmdApply").PerformClick())
        Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("sysLocation") = "Roof B"), "location set on the unit")
        m_link.Post(Sub() Button(dialog, "cmdOK").PerformClick())
        ' The main screen disposes the dialog once its ShowDialog has returned and lets the next one open.
        Assert.True(m_link.WaitFor(Function() dialog.IsDisposed))

        dialog = m_link.OpenFromMenu(Of frmCnfgMilRT)(Function() m_link.Screen.mnuCfgRtLocal)
        Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90))
        Assert.Equal("Roof B", m_link.Ui(Function() dialog.txtSysLocation.Text))
        m_link.CloseDialogs()
        m_link.Unit.Set("sysLocation", "Site A")
    End Sub

    ''' <summary>Each menu item opens the dialog its name says.</summary>
    <Theory>
    <InlineData("mnuAbout", "frmAbout")>
    <InlineData("mnuPreferences", "frmOptions")>
    <InlineData("mnuPassword", "frmPassword")>
    <InlineData("mnuLocalActiveAlarms", "frmActiveAlarms")>
    <InlineData("mnuToolsPM", "frmPerformanceMonitor1000")>
    <InlineData("mnuComboConfiguration", "frmComboConfig1800")>
    <InlineData("mnuHelpInfo", "frmGetDiagnostics")>
    <InlineData("mnuUpdates", "frmUpdates")>
    Public Sub MenuItemOpensItsDialog(ByVal menu As String, ByVal dialog As String)
        Dim item As ToolStripMenuItem = m_link.Ui(Function() DirectCast(GetType(frmMDI).GetProperty(menu, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(m_link.Screen), ToolStripMenuItem))
        m_link.Post(Sub() item.PerformClick())
        Assert.True(m_link.WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = dialog AndAlso f.Visible)), dialog & " opened")
        m_link.CloseDialogs()
    End Sub

    ''' <summary>The toolbar's buttons do what their menu items do.</summary>
    <Theory>
    <InlineData("SiteLocalConfigureBtn", "frmCnfgMilRT")>
    <InlineData("GetLinkInfoBtn", "frmGetDiagnostics")>
    Public Sub ToolbarButtonOpensItsDialog(ByVal button As String, ByVal dialog As String)
        m_link.Post(Sub()
                        Dim toolbar As ToolBar = DirectCast(m_link.Screen.Controls.Find("MainToolb", True)(0), ToolBar)
                        Dim pressed As ToolBarButton = toolbar.Buttons.Cast(Of ToolBarButton)().First(Function(b) b.Name = button)
                        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(toolbar, {New ToolBarButtonClickEventArgs(pressed)})
                    End Sub)
        Assert.True(m_link.WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = dialog AndAlso f.Visible)), dialog & " opened")
        m_link.CloseDialogs()
    End Sub

    ''' <summary>Clear Events asks first, then empties the event log.</summary>
    <Fact>
    Public Sub ClearEventsAsksThenEmptiesTheEventLog()
        m_link.Messages.Clear()
        m_link.Post(Sub() m_link.Screen.mnuLogClear.PerformClick())
        Assert.True(m_link.WaitFor(Function() m_link.Messages.Count > 0), "asked")
        Assert.Contains(GlobalConsts.WmuxAskClearLog, m_link.Messages)
        Assert.True(m_link.WaitFor(Function() EventCount(m_link.Screen) = 0), "log emptied")
    End Sub

    ''' <summary>frmClock raises UpdateTime when the site's time is read again.</summary>
    <Fact>
    Public Sub ClockRaisesUpdateTime()
        Dim raised As Boolean = m_link.Ui(Function()
                                              Dim got As Boolean
                                              Using clock As New frmClock("Site A", New Date(2020, 5, 1, 12, 0, 0))
                                                  AddHandler clock.UpdateTime, Sub(ByRef dt As Date) got = True
                                                  clock.Show()
                                                  clock.btnRefresh.PerformClick()
                                              End Using
                                              Return got
                                          End Function)
        Assert.True(raised)
    End Sub

    ''' <summary>Ticking Use Managing Computer Time after editing the date shows the computer's date at once.</summary>
    <Fact>
    Public Sub ClockShowsTheComputersDateAtOnceAfterAnEdit()
        Dim shown As Date = m_link.Ui(Function()
                                          Using clock As New frmClock("Site A", New Date(2020, 5, 1, 12, 0, 0))
                                              clock.Show()
                                              clock.dtpDate.Value = New Date(2021, 1, 1)
                                              clock.chkUsePCTime.Checked = True
                                              Return clock.dtpDate.Value.Date
                                          End Using
                                      End Function)
        Assert.Equal(Date.Today, shown)
    End Sub

    ''' <summary>Clear Counters has the monitor clear both sites' counters, and says so in the event log.</summary>
    <Fact>
    Public Sub ClearCountersIsNotedInTheEventLog()
        m_link.Post(Sub() m_link.Screen.mnuClearCounters.PerformClick())
        Assert.True(m_link.WaitFor(Function() EventTexts(m_link.Screen).Any(Function(t) t.Contains(GlobalResource.ctlMonitorMsg_TdmCountersCleared))))
    End Sub

    ''' <summary>
    ''' Software Upgrade opens the host's upgrade window (OnSwuButtonPressed, 004) for the
    ''' unit's address; the upgrade's traps reach the event log while it is open.
    ''' </summary>
    <Fact>
    Public Sub SoftwareUpgradeOpensTheHostsUpgradeWindowForTheUnit()
        Dim upgrade As New HostUpgradeWindow()
        Dim asked As List(Of String) = Nothing
        m_link.Ui(Sub() m_link.Screen.OnSwuButtonPressed = Function(addresses)
                                                                asked = addresses
                                                                Return upgrade
                                                            End Function)
        m_link.Post(Sub() m_link.Screen.mnuSoftwareUpgrade.PerformClick())
        Assert.True(m_link.WaitFor(Function() asked IsNot Nothing))
        Assert.Contains("192.0.2.10", asked)
        Assert.True(m_link.Ui(Function() m_link.Screen.IsSwuActive))
        m_link.Ui(Sub() upgrade.Trap("Upgrade started", "192.0.2.10"))
        Assert.True(m_link.WaitFor(Function() EventTexts(m_link.Screen).Any(Function(t) t.Contains("Upgrade started"))))
        m_link.Ui(Sub() upgrade.Close())
        Assert.False(m_link.Ui(Function() m_link.Screen.IsSwuActive))
    End Sub

    ''' <summary>The Actions menu's buzzer items set the unit's buzzer and check the mode chosen.</summary>
    <Fact>
    Public Sub SiteConfigurationBuzzerItemSetsTheUnitsBuzzer()
        Dim dialog As frmCnfgMilRT = OpenSiteConfiguration()
        Dim off As MenuItem = m_link.Ui(Function() Item(Of MenuItem)(dialog, "mnuActionsBuzzerOff"))
        m_link.Messages.Clear()
        m_link.Post(Sub() off.PerformClick())
        Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000OduBuzzerAdminState") = CInt(GlobalConsts.BuzzerMode.Off).ToString()),
                    m_link.Unit.Get("winlink1000OduBuzzerAdminState") & " " & String.Join(" | ", m_link.Messages))
        Assert.True(m_link.WaitFor(Function() off.Checked))
        m_link.CloseDialogs()
    End Sub

    ''' <summary>Installation Mode (Actions menu) asks first, then puts the unit into installation mode.</summary>
    <Fact>
    Public Sub SiteConfigurationInstallationModePutsTheUnitIntoInstallation()
        Dim dialog As frmCnfgMilRT = OpenSiteConfiguration()
        m_link.Unit.Set("winlink1000OduSrvMode", "3")
        m_link.Messages.Clear()
        m_link.Post(Sub() Item(Of MenuItem)(dialog, "mnuActionsInstallationMode").PerformClick())
        Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000OduSrvMode") = CInt(GlobalConsts.eUnitOperationModes.Installation).ToString()), String.Join(" | ", m_link.Messages))
        Assert.NotEmpty(m_link.Messages)
        m_link.CloseDialogs()
    End Sub

    ''' <summary>
    ''' Preferences sends the trap user and password to the local trap service through 007's
    ''' client (its Thrift service, 020, is played by a recorder on a free port).
    ''' </summary>
    <Fact>
    Public Sub PreferencesSendTheTrapUserToTheTrapService()
        Dim service As New TrapServiceRecorder()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = DirectCast(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim server As New Thrift.Server.TSimpleServer(New TrapInfo.Thrift.TrapInfoService.Processor(service), New Thrift.Transport.TServerSocket(port, 1000))
        Dim serving As New Thread(Sub()
                                      Try
                                          server.Serve()
                                      Catch ex As Exception
                                      End Try
                                  End Sub) With {.IsBackground = True}
        serving.Start()
        MultiServiceStarter.ServiceStarter.WinSnmpHelper.ServerPort = port
        Try
            Dim options As frmOptions = m_link.OpenFromMenu(Of frmOptions)(Function() m_link.Screen.mnuPreferences)
            m_link.Ui(Sub()
                          options.txtTrapUser.Text = "trapper"
                          options.txtTrapPswd.Text = "secret12"
                      End Sub)
            m_link.Post(Sub() Button(options, "btnApply").PerformClick())
            Assert.True(service.Received.WaitOne(30000), "the trap service was called")
            Assert.Equal("trapper", service.Info.User)
            Assert.Equal("secret12", service.Info.Password)
            Assert.Equal("-1", service.Info.PrivProtocol)
        Finally
            server.Stop()
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>
    ''' A change to the SNMP timeout stays pending when the GSU location format is switched
    ''' and switched back, so OK applies it.
    ''' </summary>
    <Fact>
    Public Sub PreferencesOkAppliesAChangeAfterTheLocationFormatIsSwitchedBack()
        ' The manager's registry key, from which Preferences load (a login after the first creates it).
        Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath("")).Close()
        Dim adapterTimeout As Integer = Link.BLCLAdapter.ShortInterval
        Try
            Dim options As frmOptions = m_link.OpenFromMenu(Of frmOptions)(Function() m_link.Screen.mnuPreferences)
            m_link.Ui(Sub()
                          options.numSNMPTimeout.Value = 3
                          options.rdDecimalDegrees.Checked = True
                          options.rdDegreesMinutesSeconds.Checked = True
                      End Sub)
            m_link.Post(Sub() options.btnSubmit.PerformClick())
            Assert.True(m_link.WaitFor(Function() m_link.Settings.Timeout = 3000), "timeout " & m_link.Settings.Timeout)
        Finally
            m_link.CloseDialogs()
            m_link.Settings.Timeout = 2000
            Link.BLCLAdapter.ShortInterval = adapterTimeout
        End Try
    End Sub

    ''' <summary>Enter in Preferences, before any change has enabled Apply, ends the dialog with OK.</summary>
    <Fact>
    Public Sub PreferencesEnterBeforeAnyChangeEndsWithOk()
        Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath("")).Close()
        Try
            Dim options As frmOptions = m_link.OpenFromMenu(Of frmOptions)(Function() m_link.Screen.mnuPreferences)
            m_link.Post(Sub()
                            options.txtMonitorPath.Focus()
                            options.txtMonitorPath.PreProcessMessage(Message.Create(options.txtMonitorPath.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
                        End Sub)
            Assert.True(m_link.WaitFor(Function() options.IsDisposed), "the dialog closed")
            Assert.Equal(DialogResult.OK, options.DialogResult)
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>
    ''' Preferences opened before the manager's registry key exists (a first run's login creates only
    ''' SOFTWARE) still load: they show the link's monitor interval and SNMP timeout.
    ''' </summary>
    <Fact>
    Public Sub PreferencesLoadBeforeTheRegistryKeyExists()
        Registry.CurrentUser.DeleteSubKeyTree(GlobalMethods.GetRegistryPath(""), False)
        Try
            Dim options As frmOptions = m_link.OpenFromMenu(Of frmOptions)(Function() m_link.Screen.mnuPreferences)
            Assert.Equal(2D, m_link.Ui(Function() options.numMonitorInterval.Value))
            Assert.Equal(2D, m_link.Ui(Function() options.numSNMPTimeout.Value))
        Finally
            m_link.CloseDialogs()
            Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath("")).Close()
        End Try
    End Sub

    ''' <summary>
    ''' Change Password before the manager's registry key exists (a first run's login creates only
    ''' SOFTWARE) cannot store the new password, and the dialog does not end with OK as if it had. (Under
    ''' Mono a modal dialog closes as soon as its button's result is set, so its result is what tells.)
    ''' </summary>
    <Fact>
    Public Sub ChangePasswordDoesNotEndWithOkWhenThePasswordCannotBeStored()
        Registry.CurrentUser.DeleteSubKeyTree(GlobalMethods.GetRegistryPath(""), False)
        Try
            Dim dialog As frmPassword = m_link.OpenFromMenu(Of frmPassword)(Function() m_link.Screen.mnuPassword)
            m_link.Ui(Sub()
                          dialog.txtOldPassword.Text = "admin"
                          dialog.txtNewPassword.Text = "secret1"
                          dialog.txtConfirmNewPassword.Text = "secret1"
                          dialog.btnOk.PerformClick()
                      End Sub)
            Assert.True(m_link.WaitFor(Function() dialog.IsDisposed))
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        Finally
            m_link.CloseDialogs()
            Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath("")).Close()
        End Try
    End Sub

    ''' <summary>Opens the local site configuration from the menu and waits until it has the unit's data.</summary>
    Private Function OpenSiteConfiguration() As frmCnfgMilRT
        Dim dialog As frmCnfgMilRT = m_link.OpenFromMenu(Of frmCnfgMilRT)(Function() m_link.Screen.mnuCfgRtLocal)
        Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
        Return dialog
    End Function

    ''' <summary>A control or menu item that a form declares WithEvents (Private in the designer).</summary>
    Private Shared Function Item(Of T)(ByVal form As Object, ByVal name As String) As T
        Return DirectCast(form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

    ''' <summary>The texts of the main screen's event log rows.</summary>
    Private Function EventTexts(ByVal screen As frmMDI) As List(Of String)
        Return m_link.Ui(Function()
                             Dim viewer As Control = DirectCast(screen.TrapViewer, Control)
                             Return viewer.Controls.Find("dataGridView1", True).OfType(Of DataGridView)().SelectMany(Function(g) g.Rows.Cast(Of DataGridViewRow)()) _
                                 .Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value)))).ToList()
                         End Function)
    End Function

    Private Shared Function Button(ByVal form As Form, ByVal name As String) As Button
        Return DirectCast(form.Controls.Find(name, True)(0), Button)
    End Function

    ''' <summary>The rows of the main screen's event log (025's trap viewer grid).</summary>
    Private Shared Function EventCount(ByVal screen As frmMDI) As Integer
        Dim viewer As Control = screen.Controls.Find("ctlTrapsViewer", True).FirstOrDefault()
        If viewer Is Nothing Then viewer = DirectCast(screen.TrapViewer, Control)
        Return viewer.Controls.Find("dataGridView1", True).OfType(Of DataGridView)().Sum(Function(g) g.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
    End Function
End Class

''' <summary>The local trap service (020) as its Thrift clients see it: keeps what it was sent.</summary>
Public NotInheritable Class TrapServiceRecorder
    Implements TrapInfo.Thrift.TrapInfoService.Iface

    Public ReadOnly Received As New ManualResetEvent(False)
    Public Info As TrapInfo.Thrift.TrapInfo

    Public Function UpdateNMSTrapService(ByVal sent As TrapInfo.Thrift.TrapInfo) As TrapInfo.Thrift.Status Implements TrapInfo.Thrift.TrapInfoService.Iface.UpdateNMSTrapService
        Info = sent
        Received.Set()
        Return TrapInfo.Thrift.Status.Success
    End Function

    Public Sub UpdateDestinationPort(ByVal port As Integer) Implements TrapInfo.Thrift.TrapInfoService.Iface.UpdateDestinationPort
    End Sub

    Public Function GetVersion() As Integer Implements TrapInfo.Thrift.TrapInfoService.Iface.GetVersion
        Return 1
    End Function
End Class

''' <summary>The host's upgrade window as frmMDI sees it (004 opens 017's window and hands it back).</summary>
Public NotInheritable Class HostUpgradeWindow
    Implements ISwuManager

    Public Event SoftwareUpgradeMainClosed As Action Implements ISwuManager.SoftwareUpgradeMainClosed
    Public Event SendTrapToLogger As Action(Of String, String, GlobalConsts.eTrapType) Implements ISwuManager.SendTrapToLogger

    Public Sub Trap(ByVal text As String, ByVal address As String)
        RaiseEvent SendTrapToLogger(text, address, GlobalConsts.eTrapType.STATUS_TRAP)
    End Sub

    Public Sub Close()
        RaiseEvent SoftwareUpgradeMainClosed()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

<CollectionDefinition("SeltaVel link")>
Public Class SeltaVelLinkCollection
    Implements ICollectionFixture(Of SeltaVelLink)
End Class

''' <summary>
''' The unit, the services 004's bootstrapper registers, one login, and the main screen running on
''' a UI thread of its own for the collection. Message boxes the code shows are answered Yes/OK
''' and their texts kept.
''' </summary>
Public Class SeltaVelLink
    Implements IDisposable

    Public Unit As UnitAgent
    Public Settings As IRuntimeSettings
    Public Controller As CBLController
    Public Screen As frmMDI
    Public ReadOnly Messages As New List(Of String)
    Private m_host As Form
    Private m_ui As CUIManager
    Private m_thread As Thread
    Private ReadOnly m_services As New Dictionary(Of Type, Object)

    Public Sub New()
        Me.New(False, New String() {})
    End Sub

    ''' <summary>The older line's unit with further values (NAME=VALUE).</summary>
    Protected Sub New(ByVal farEndSlave As Boolean, ByVal moreValues As String())
        ' Its bandwidths (as LinkFixture's: 10 MHz, and 20 MHz with ACS, the current one), whose channels
        ' are all admitted (the older line's installation wizard offers them on its DFS page).
        Me.New(farEndSlave, "oduIntegratedAntenna", "7", "95", "192.0.2.10",
               {"winlink1000OduAirCurrentRateCBW=20000", "winlink1000OduAirChannelBWAvail.1=1", "winlink1000OduAirChannelBWAvail.2=2",
               "winlink1000OduAirChannelBWAvail.3=3", "winlink1000OduAirChannelsAdminState.2=111", "winlink1000OduAirChannelsAdminState.3=111"}.Concat(moreValues).ToArray())
    End Sub

    ''' <summary>A link of another product and release (its unit's own address and further values, NAME=VALUE, given).
    ''' farEndSlave: whether the unit is master and its far end the slave from the start (the GSS and 2000 links, the older
    ''' line's link in TrunkConfigured). The 1000 link keeps its two ends in one role, as its tests were written; the 1000
    ''' performance monitor test gives the far end the other role itself.</summary>
    Protected Sub New(ByVal farEndSlave As Boolean, ByVal product As String, ByVal version As String, ByVal minorVersion As String, ByVal address As String, ByVal ParamArray unitValues As String())
        WpfTypesForMono.Offer()
        Start(farEndSlave, product, version, minorVersion, address, unitValues)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub Start(ByVal farEndSlave As Boolean, ByVal product As String, ByVal version As String, ByVal minorVersion As String, ByVal address As String, ByVal unitValues As String())
        Unit = New UnitAgent(New UnitOptions With {
            .Port = 0,
            .MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
            .Product = product,
            .Rows = 3})
        ' A unit of release 7.95, the first with central-frequency channel lists: the site configuration
        ' takes its channels from the unit's channel table and checks the chosen one against it on Apply.
        Unit.Set("winlink1000OduAdmSnmpAgentVersion", version)
        Unit.Set("winlink1000OduAdmSnmpAgentMinorVersion", minorVersion)
        ' The table: three channels from 5.740 GHz in steps of 5 MHz, all operating, available and
        ' default; the unit works on the second.
        Unit.Set("winlink1000OduAirMinFrequency", "5740")
        Unit.Set("winlink1000OduAirMaxFrequency", "5750")
        Unit.Set("winlink1000OduAirFreqResolution", "5")
        Unit.Set("winlink1000OduAirFreq", "5745")
        Unit.Set("winlink1000OduAirNumberOfChannels", "3")
        For channel As Integer = 1 To 3
            Unit.Set("winlink1000OduAirChannelsOperState." & channel, "1")
            Unit.Set("winlink1000OduAirChannelsAvail." & channel, "1")
            Unit.Set("winlink1000OduAirChannelsDefaultFreq." & channel, "1")
        Next
        Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
        ' A product that the product information file (info.dat) knows: the screen limits its functions for
        ' an unrecognized one.
        Unit.Set("winlink1000OduProductId", "F58")
        Unit.Set("sysLocation", "Site A")
        Unit.Set("sysName", "Unit One")
        Unit.Set("winlink1000OduAirSSID", "LINK0007")
        Unit.Set("winlink1000OduAdmLinkName", "Link 7")
        ' The unit's own configured addresses (documentation range; never contacted).
        Unit.Set("winlink1000OduAdmAddres", address)
        Unit.Set("winlink1000OduAdmMask", "255.255.255.0")
        Unit.Set("winlink1000OduAdmGateway", "192.0.2.1")
        Unit.Set("winlink1000OduAgnNTPCfgTimeServerIP", "192.0.2.1")
        For Each value As String In unitValues
            Unit.Set(value.Split("="c)(0), value.Substring(value.IndexOf("="c) + 1))
        Next
        ' The unit is the link's master; its far end (the same stand-in under the remote community) the slave.
        If farEndSlave Then
            Unit.Set("winlink1000OduAirMstrSlv", "1")
            Unit.SetRemote("winlink1000OduAirMstrSlv", "2")
        End If
        Unit.Start()

        Settings = FakeSettings.Create()
        Dim values As Dictionary(Of String, Object) = FakeSettings.Values(Settings)
        values("RecentIpAddresses") = New List(Of String) From {"127.0.0.1"}
        values("MonitorInterval") = 2000
        values("Timeout") = 2000
        values("LoginSnmpVersion") = GlobalConsts.SnmpMode.V2
        values("UserType") = GlobalConsts.eUserType.Installer

        ' InitApplication reads the product information from Application.StartupPath\Files\info.dat.
        Dim files As String = Path.Combine(Application.StartupPath, "Files")
        Directory.CreateDirectory(files)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"), True)

        Controller = New CBLController()
        m_services(GetType(IRuntimeSettings)) = Settings
        m_services(GetType(ISwuSettings)) = Settings
        m_services(GetType(IDataAccess)) = Controller
        m_services(GetType(IServiceLocator)) = New AdministrationLocator()
        m_services(GetType(IDebugHsuMultiplier)) = New DebugHsuMultiplier()
        UseServices()

        Dim started As New ManualResetEvent(False)
        Controller.InitApplication(New String() {"RENRELORManager.exe"}, Sub(e) started.Set())
        started.WaitOne(60000)
        Dim loggedIn As New ManualResetEvent(False)
        Controller.Login(New LoginParams With {.IpAddress = "127.0.0.1", .OduEndPointPort = Unit.Port, .ReadOnlyCommunity = "public",
                                               .ReadWriteCommunity = "private", .UserType = GlobalConsts.eUserType.Installer,
                                               .LoginSnmpVersion = GlobalConsts.SnmpMode.V2}, True, Sub(e) loggedIn.Set())
        loggedIn.WaitOne(90000)

        BeforeScreen()
        ' The main screen on its UI thread: 016 hosts frmMDI and calls RunMainForm(True).
        Dim ready As New ManualResetEvent(False)
        m_thread = New Thread(Sub()
                                  UiScript.TakeOverPosts()
                                  m_host = New Form With {.Width = 1100, .Height = 700, .Text = "host"}
                                  Dim provider As New Ptp2KStandAloneProvider()
                                  Screen = DirectCast(provider.MainForm, frmMDI)
                                  Screen.Dock = DockStyle.Fill
                                  m_host.Controls.Add(Screen)
                                  m_ui = DirectCast(provider.UIManager, CUIManager)
                                  m_ui.MainForm = Screen
                                  Dim answer As New System.Windows.Forms.Timer With {.Interval = 200}
                                  AddHandler answer.Tick, AddressOf AnswerMessageBoxes
                                  answer.Start()
                                  AddHandler m_host.Shown, Sub()
                                                               ready.Set()
                                                               m_ui.RunMainForm(True)
                                                           End Sub
                                  Application.Run(m_host)
                              End Sub)
        m_thread.SetApartmentState(ApartmentState.STA)
        m_thread.IsBackground = True
        m_thread.Start()
        If Not ready.WaitOne(120000) Then Throw New TimeoutException("the main screen did not show")
        ' RunMainForm shows its progress dialog until the link's first data has arrived.
        WaitFor(Function() Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "ProgressFrm" AndAlso f.Visible), 60)
    End Sub

    ''' <summary>What a link's collection prepares after the login and before the main screen starts.</summary>
    Protected Overridable Sub BeforeScreen()
    End Sub

    Public Sub UseServices()
        IoC.GetInstance = Function(type As Type, key As String)
                              Dim service As Object = Nothing
                              m_services.TryGetValue(type, service)
                              Return service
                          End Function
    End Sub

    ''' <summary>Runs on the UI thread and returns its result.</summary>
    Public Function Ui(Of T)(ByVal work As Func(Of T)) As T
        Return DirectCast(m_host.Invoke(work), T)
    End Function

    Public Sub Ui(ByVal work As Action)
        m_host.Invoke(work)
    End Sub

    ''' <summary>Queues work on the UI thread and returns at once (a click that opens a modal dialog).</summary>
    Public Sub Post(ByVal work As Action)
        m_host.BeginInvoke(work)
    End Sub

    ''' <summary>Polls a condition on the UI thread for up to the given seconds.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do
            Try
                If Ui(condition) Then Return True
            Catch ex As Exception
            End Try
            Thread.Sleep(250)
        Loop While clock.Elapsed.TotalSeconds < seconds
        Return False
    End Function

    ''' <summary>Clicks a menu item and returns the dialog of the given type it opens.</summary>
    Public Function OpenFromMenu(Of T As Form)(ByVal item As Func(Of ToolStripMenuItem)) As T
        Dim menu As ToolStripMenuItem = Ui(item)
        Post(Sub() menu.PerformClick())
        Dim dialog As T = Nothing
        WaitFor(Function()
                    dialog = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    Return dialog IsNot Nothing
                End Function)
        Assert.NotNull(dialog)
        Return dialog
    End Function

    ''' <summary>Closes the dialogs above the main screen, as their close boxes do.</summary>
    Public Sub CloseDialogs()
        For i As Integer = 1 To 5
            Dim open As Boolean = Ui(Function()
                                         Dim dialogs As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot m_host AndAlso f.Visible).ToList()
                                         For Each dialog As Form In dialogs
                                             dialog.Close()
                                         Next
                                         Return dialogs.Count > 0
                                     End Function)
            If Not open Then Return
            Thread.Sleep(500)
        Next
    End Sub

    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "MessageBoxForm" AndAlso form.Visible Then
                Dim text As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                SyncLock Messages
                    Messages.Add(If(text Is Nothing, form.Text, CStr(text.GetValue(form))))
                End SyncLock
                form.DialogResult = DialogResult.Yes
            End If
        Next
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            If m_host IsNot Nothing Then
                CloseDialogs()
                Ui(Sub()
                       m_ui.ClearMonitor()
                       m_host.Close()
                   End Sub)
            End If
            m_thread.Join(10000)
        Catch ex As Exception
        End Try
        Try
            Controller.Logout()
        Catch ex As Exception
        End Try
        Unit.Dispose()
    End Sub

    ''' <summary>The program's service locator (004's), for the one service the data layer asks of it.</summary>
    Private NotInheritable Class AdministrationLocator
        Implements IServiceLocator

        Private ReadOnly m_administration As New AppAdministrationService()
        Private ReadOnly m_singletons As New FtpLoggerFactory()

        Public Function ServiceFactory(Of T As {Class, IServiceFactory})() As T Implements IServiceLocator.ServiceFactory
            Return If(TryCast(m_administration, T), TryCast(m_singletons, T))
        End Function
    End Class
End Class

''' <summary>Settings stand-in: a property keeps what is set, an unset one reads as its type's default.</summary>
Public NotInheritable Class FakeSettings
    Inherits System.Runtime.Remoting.Proxies.RealProxy
    Implements System.Runtime.Remoting.IRemotingTypeInfo

    Private ReadOnly m_values As New Dictionary(Of String, Object)
    Private ReadOnly m_events As New Dictionary(Of String, [Delegate])

    Private Sub New()
        MyBase.New(GetType(IRuntimeSettings))
    End Sub

    Public Property TypeName() As String Implements System.Runtime.Remoting.IRemotingTypeInfo.TypeName

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements System.Runtime.Remoting.IRemotingTypeInfo.CanCastTo
        Return fromType.IsAssignableFrom(GetType(IRuntimeSettings))
    End Function

    Public Shared Function Create() As IRuntimeSettings
        Return DirectCast(New FakeSettings().GetTransparentProxy(), IRuntimeSettings)
    End Function

    Public Shared Function Values(ByVal proxy As Object) As Dictionary(Of String, Object)
        Return DirectCast(System.Runtime.Remoting.RemotingServices.GetRealProxy(proxy), FakeSettings).m_values
    End Function

    Public Overrides Function Invoke(ByVal msg As System.Runtime.Remoting.Messaging.IMessage) As System.Runtime.Remoting.Messaging.IMessage
        Dim callMessage As System.Runtime.Remoting.Messaging.IMethodCallMessage = DirectCast(msg, System.Runtime.Remoting.Messaging.IMethodCallMessage)
        Dim method As MethodInfo = DirectCast(callMessage.MethodBase, MethodInfo)
        Dim name As String = method.Name
        Dim result As Object = Nothing
        SyncLock m_values
            If name = "Equals" Then
                result = ReferenceEquals(GetTransparentProxy(), callMessage.Args(0))
            ElseIf name = "GetHashCode" Then
                result = GetHashCode()
            ElseIf name.StartsWith("set_") AndAlso callMessage.ArgCount = 1 Then
                m_values(name.Substring(4)) = callMessage.Args(0)
            ElseIf name.StartsWith("get_") AndAlso callMessage.ArgCount = 0 Then
                m_values.TryGetValue(name.Substring(4), result)
            ElseIf name.StartsWith("add_") Then
                Dim added As [Delegate] = Nothing
                m_events.TryGetValue(name.Substring(4), added)
                m_events(name.Substring(4)) = [Delegate].Combine(added, DirectCast(callMessage.Args(0), [Delegate]))
            ElseIf name.StartsWith("remove_") Then
                Dim removed As [Delegate] = Nothing
                m_events.TryGetValue(name.Substring(7), removed)
                m_events(name.Substring(7)) = [Delegate].Remove(removed, DirectCast(callMessage.Args(0), [Delegate]))
            End If
        End SyncLock
        If result Is Nothing AndAlso method.ReturnType.IsValueType AndAlso method.ReturnType IsNot GetType(Void) Then
            result = Activator.CreateInstance(method.ReturnType)
        End If
        Return New System.Runtime.Remoting.Messaging.ReturnMessage(result, Nothing, 0, callMessage.LogicalCallContext, callMessage)
    End Function
End Class
