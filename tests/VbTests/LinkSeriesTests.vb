Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports BraveRo
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxDALIntefaces
Imports Xunit

''' <summary>
''' The link screen on both link series: a 1000-series link (release 7.95, the
''' SeltaVelLink of SeltaVelTests) and a 2000-series link (release 20.97, SeltaVelLink2000), each
''' against the SNMP unit stand-in with frmMDI hosted as 016 hosts it.
''' </summary>
<Collection("SeltaVel link")>
Public Class LinkSeries1000Tests
    Private ReadOnly m_link As SeltaVelLink

    Public Sub New(ByVal link As SeltaVelLink)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The 1000 manager (a 2000 manager with the 1000 product id) reads the ODU and antenna data.</summary>
    <Fact>
    Public Sub ReadsProductAndAntennaData()
        Assert.True(m_link.WaitFor(Function() Link.LocalSiteReflector.ODUObj IsNot Nothing AndAlso Link.LocalSiteReflector.AntennaParamsObj IsNot Nothing, 60))
        Assert.False(Link.LocalProductId.AntennaGainExternal)
    End Sub

    ''' <summary>
    ''' Link quality (012's CPER, fed by the radio view from the monitor's frame counters) fills its
    ''' window and then reports the bad-frame ratio of the frames counted.
    ''' </summary>
    <Fact>
    Public Sub LinkQualityFollowsTheFrames()
        Dim quality As String = Nothing
        Using per As New WmuxSnmpMng.CPER()
            AddHandler per.Changed, Sub(arr, average) quality = average
            For sample As Integer = 1 To 11
                per.Add(New CUInt32(sample * 1000), New CUInt32(sample * 10))
            Next
        End Using
        Assert.Equal(0.01, CDbl(quality), 6)
    End Sub

    ''' <summary>The performance monitor's Get shows the unit's interface rows (the remote site reports slave).</summary>
    <Fact>
    Public Sub PerformanceMonitorShowsTheUnitsInterfaces()
        AsMasterWithSlaveFarEnd(
            Sub()
                Dim monitor As frmPerformanceMonitor1000 = m_link.OpenFromMenu(Of frmPerformanceMonitor1000)(Function() LinkSeries2000Tests.Member(Of ToolStripMenuItem)(m_link.Screen, "mnuToolsPM"))
                Assert.True(m_link.WaitFor(Function() monitor.tbbUpload.Enabled AndAlso monitor.tvwInterface.Nodes.Count > 0, 60), "Get enabled on the unit's interfaces")
                m_link.Post(Sub() monitor.mnuFileUpload.PerformClick())
                Assert.True(m_link.WaitFor(Function() monitor.LvwPM.Items.Count > 0, 60), String.Join(" | ", m_link.Messages))
            End Sub)
    End Sub

    ''' <summary>The performance monitor's model reports the remote site's interfaces as new to criteria that hold none yet.</summary>
    <Fact>
    Public Sub PerformanceMonitorReportsTheRemoteSitesInterfacesAsNew()
        AsMasterWithSlaveFarEnd(
            Sub()
                Dim monitor As frmPerformanceMonitor1000 = m_link.OpenFromMenu(Of frmPerformanceMonitor1000)(Function() LinkSeries2000Tests.Member(Of ToolStripMenuItem)(m_link.Screen, "mnuToolsPM"))
                Dim model As CPMModelBase = LinkSeries2000Tests.Member(Of CPMModelBase)(monitor, "m_PMManager")
                Assert.True(m_link.WaitFor(Function()
                                               Dim criteria As PMCriteriaBase = New PMCriteria1000()
                                               Return model.SupportedCriteria(criteria, Nothing, GlobalConsts.eCommunityType.Remote) AndAlso criteria.Services <> CPMModelBase.eService.SrvNone
                                           End Function, 60), "the remote site's interfaces reported")
            End Sub)
    End Sub

    ''' <summary>Get Diagnostics (opened as frmMDI opens it) writes its file with both sites' configuration.</summary>
    <Fact>
    Public Sub DiagnosticsWritesTheSitesData()
        AsMasterWithSlaveFarEnd(
            Sub()
                Dim file As String = Path.Combine(Path.GetTempPath(), "link1000.diagnostics.txt")
                Dim diagnostics As frmGetDiagnostics = m_link.OpenFromMenu(Of frmGetDiagnostics)(Function() LinkSeries2000Tests.Member(Of ToolStripMenuItem)(m_link.Screen, "mnuHelpInfo"))
                IO.File.Delete(file)
                Dim rows As ListView = LinkSeries2000Tests.Member(Of ListView)(diagnostics, "lvwCollect")
                m_link.Ui(Sub() LinkSeries2000Tests.Member(Of TextBox)(diagnostics, "lblFilePath").Text = file)
                m_link.Post(Sub() LinkSeries2000Tests.Member(Of ToolStripButton)(diagnostics, "tbbUpload").PerformClick())
                ' The file is created, then written: its content is waited for.
                Assert.True(m_link.WaitFor(Function() IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).Contains("Unit One"), 120), m_link.Ui(Function() String.Join(" | ", rows.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ": " & i.SubItems(2).Text))))
            End Sub)
    End Sub

    ''' <summary>
    ''' The performance monitor follows the link's state reported after it opened (the unit's session state, which 019
    ''' reads on its own thread): when the link's state turns unknown, the monitor leaves the remote site chosen for the local one.
    ''' </summary>
    <Fact>
    Public Sub PerformanceMonitorTurnsToTheLocalSiteWhenTheLinkStateIsUnknown()
        AsMasterWithSlaveFarEnd(
            Sub()
                Dim monitor As frmPerformanceMonitor1000 = m_link.OpenFromMenu(Of frmPerformanceMonitor1000)(Function() LinkSeries2000Tests.Member(Of ToolStripMenuItem)(m_link.Screen, "mnuToolsPM"))
                Assert.True(m_link.WaitFor(Function() monitor.rbtSiteRemote.Enabled AndAlso monitor.tvwInterface.Nodes.Count > 0, 60), "the remote site can be chosen")
                m_link.Ui(Sub() monitor.rbtSiteRemote.PerformClick())
                Assert.True(m_link.Ui(Function() monitor.rbtSiteRemote.Checked))
                m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eUnknown).ToString())
                Try
                    Assert.True(m_link.WaitFor(Function() monitor.rbtSiteLocal.Checked, 60), String.Join(" | ", m_link.Messages))
                Finally
                    m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
                    Assert.True(LinkFixture.Eventually(Function() Link.LinkManager.LinkAvailable), "the link is up again")
                End Try
            End Sub)
    End Sub

    ''' <summary>Runs a test with the unit the link's master and its far end the slave (1 = master), so that both
    ''' sites are read as one link's; then closes its dialogs and gives both ends the collection's one role again.</summary>
    Private Sub AsMasterWithSlaveFarEnd(ByVal test As Action)
        m_link.Unit.Set("winlink1000OduAirMstrSlv", "1")
        m_link.Unit.SetRemote("winlink1000OduAirMstrSlv", "2")
        Try
            Assert.True(m_link.WaitFor(Function() Link.MasterSiteReflector Is Link.LocalSiteReflector, 60), "the link's master site known")
            test()
        Finally
            m_link.CloseDialogs()
            m_link.Unit.Set("winlink1000OduAirMstrSlv", "0")
            m_link.Unit.SetRemote("winlink1000OduAirMstrSlv", "0")
        End Try
    End Sub
End Class

<Collection("SeltaVel link 2000")>
Public Class LinkSeries2000Tests
    Private ReadOnly m_link As SeltaVelLink2000

    Public Sub New(ByVal link As SeltaVelLink2000)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The configuration dialog's Backup writes the backup file it was given.</summary>
    <Fact>
    Public Sub ConfigurationBackupWritesAFile()
        Dim dialog As frmCnfgMilRT2000 = m_link.OpenFromMenu(Of frmCnfgMilRT2000)(Function() m_link.Screen.mnuCfgRtLocal)
        Assert.True(m_link.WaitFor(Function() dialog.Loaded, 90), "the dialog loaded the unit's data")
        Dim save As SaveFileDialog = Member(Of SaveFileDialog)(dialog, "sfdSave")
        m_link.Post(Sub() Member(Of MenuItem)(dialog, "mnuFileBackup").PerformClick())
        Dim file As String = Nothing
        Assert.True(m_link.WaitFor(Function()
                                       If Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm") Then Return False
                                       file = Path.Combine(Path.GetTempPath(), "link2000.backup")
                                       IO.File.Delete(file)
                                       Member(Of ComboBox)(save, "fileNameComboBox").Text = file
                                       Member(Of Button)(save, "openSaveButton").PerformClick()
                                       Return True
                                   End Function))
        Try
            Assert.True(m_link.WaitFor(Function() IO.File.Exists(file), 90), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>Active Alarms lists the alarms of the unit's current-alarm table.</summary>
    <Fact>
    Public Sub ActiveAlarmsListsTheUnitsAlarms()
        Dim alarms As frmActiveAlarms = m_link.OpenFromMenu(Of frmActiveAlarms)(Function() Member(Of ToolStripMenuItem)(m_link.Screen, "mnuLocalActiveAlarms"))
        Try
            Assert.True(m_link.WaitFor(Function() alarms.lstActiveAlarms.Items.Count = 3, 60), m_link.Ui(Function() alarms.lstActiveAlarms.Items.Count.ToString()))
            Assert.Contains("Alarm 2", m_link.Ui(Function() String.Join("|", alarms.lstActiveAlarms.Items.Cast(Of ListViewItem)().SelectMany(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)()).Select(Function(i) i.Text))))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>The performance monitor's Get shows the unit's interface rows.</summary>
    <Fact>
    Public Sub PerformanceMonitorShowsTheUnitsInterfaces()
        Dim monitor As frmPerformanceMonitor2000 = m_link.OpenFromMenu(Of frmPerformanceMonitor2000)(Function() Member(Of ToolStripMenuItem)(m_link.Screen, "mnuToolsPM"))
        Try
            Assert.True(m_link.WaitFor(Function() monitor.tbbUpload.Enabled, 60), "Get enabled")
            m_link.Post(Sub() monitor.mnuFileUpload.PerformClick())
            Assert.True(m_link.WaitFor(Function() monitor.LvwPM.Items.Count > 0, 60), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>
    ''' The thresholds dialog (opened from the performance monitor) takes the Ethernet capacity in Mbps up to the unit's
    ''' maximum of 100000 Kbps: Apply with 150 Mbps flags the field and keeps the dialog open.
    ''' </summary>
    <Fact>
    Public Sub ThresholdsRejectACapacityAboveTheUnitsMaximum()
        Try
            Dim thresholds As frmThresholds2000 = OpenThresholdsWithCapacity50Mbps()
            m_link.Ui(Sub() thresholds.txtUnderThroughput.Text = "150")
            m_link.Post(Sub() thresholds.cmdApply.PerformClick())
            Assert.True(m_link.WaitFor(Function() thresholds.epThreshold.GetError(thresholds.txtUnderThroughput) <> ""), "the capacity flagged")
            Assert.True(m_link.Ui(Function() thresholds.Visible))
            Assert.Equal("50000", m_link.Unit.Get("winlink1000OduPerfMonEthCapacityThreshKbps"))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>The thresholds dialog asks before it closes with an edited Ethernet capacity that was not applied.</summary>
    <Fact>
    Public Sub ThresholdsAskBeforeDroppingAnEditedCapacity()
        Try
            Dim thresholds As frmThresholds2000 = OpenThresholdsWithCapacity50Mbps()
            m_link.Ui(Sub() thresholds.txtUnderThroughput.Text = "60")
            m_link.Messages.Clear()
            m_link.Post(Sub() thresholds.Close())
            Assert.True(m_link.WaitFor(Function() Not thresholds.Visible))
            Assert.Contains(m_link.Messages, Function(m) m.Contains(GlobalResource.frmPMDialogMsg_NotApplied))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>Opens the thresholds dialog from the performance monitor, the unit's Ethernet capacity threshold at 50 Mbps, and
    ''' checks that its Ethernet thresholds can be edited.</summary>
    Private Function OpenThresholdsWithCapacity50Mbps() As frmThresholds2000
        m_link.Unit.Set("winlink1000OduPerfMonEthCapacityThreshKbps", "50000")
        Dim monitor As frmPerformanceMonitor2000 = m_link.OpenFromMenu(Of frmPerformanceMonitor2000)(Function() Member(Of ToolStripMenuItem)(m_link.Screen, "mnuToolsPM"))
        Assert.True(m_link.WaitFor(Function() monitor.tbbThreshold.Enabled, 60), "thresholds enabled")
        m_link.Post(Sub() monitor.mnuConfigurationThreshold.PerformClick())
        Dim thresholds As frmThresholds2000 = Nothing
        Assert.True(m_link.WaitFor(Function()
                                       thresholds = Application.OpenForms.OfType(Of frmThresholds2000)().FirstOrDefault(Function(f) f.Visible)
                                       Return thresholds IsNot Nothing AndAlso thresholds.txtUnderThroughput.Text = "50"
                                   End Function, 60), "the unit's thresholds shown")
        Assert.True(m_link.Ui(Function() thresholds.pnlOduPortTresholds.Enabled), "the Ethernet thresholds editable")
        Return thresholds
    End Function

    ''' <summary>
    ''' Get Diagnostics (opened as frmMDI opens it) writes its file with the unit's data, its
    ''' spectrum step waiting for both sites' spectrum.
    ''' </summary>
    <Fact>
    Public Sub DiagnosticsWritesTheUnitsData()
        Assert.Contains("Link established", Diagnose())
    End Sub

    ''' <summary>Get Diagnostics writes its file also for a unit that keeps no events and no spectrum records.</summary>
    <Fact>
    Public Sub DiagnosticsWritesTheFileForAUnitWithNoEventsOrSpectrum()
        m_link.Unit.Set("winlink1000OduAgnLastEventsNumber", "0")
        m_link.Unit.Set("winlink1000OduAirNumberOfSpectrumChannels", "0")
        Try
            Assert.DoesNotContain("Link established", Diagnose())
        Finally
            m_link.Unit.Set("winlink1000OduAgnLastEventsNumber", "1")
            m_link.Unit.Set("winlink1000OduAirNumberOfSpectrumChannels", "2")
        End Try
    End Sub

    ''' <summary>
    ''' Get Diagnostics writes its file on a link whose master supports HSS over the 1G Ethernet, with the unit that the
    ''' master's HSS discovery found.
    ''' </summary>
    <Fact>
    Public Sub DiagnosticsWritesTheHssDiscoveryOfAnHssOverEthernetMaster()
        m_link.Unit.Set("winlink1000OduAirHssSupportedSynchronizationProtocol", CInt(GlobalConsts.HssSyncProtocols.HSS_OVER_1G).ToString())
        m_link.Unit.Set("winlink1000OduAirHssNumberOfDiscoveredODUs", "1")
        m_link.Unit.Set("winlink1000OduAirHssDiscoverODUDescription.1", "D1,192.0.2.30,1,2,2,3,Site B,2,0,0,Far Unit")
        Try
            Relink(Function() Link.MasterSiteReflector.HSSState.IsHssEthSupportedHardware AndAlso
                       Link.LocalSiteReflector.HSSState.NumberOfDiscoveryDevices = 1 AndAlso Link.RemoteSiteReflector.HSSState.NumberOfDiscoveryDevices = 1)
            WaitForTheDiscoveryReads()
            Assert.Contains("Far Unit", Diagnose())
        Finally
            m_link.Unit.Set("winlink1000OduAirHssSupportedSynchronizationProtocol", "0")
            m_link.Unit.Set("winlink1000OduAirHssNumberOfDiscoveredODUs", "0")
            Relink(Function() Not Link.MasterSiteReflector.HSSState.IsHssEthSupportedHardware AndAlso
                       Link.LocalSiteReflector.HSSState.NumberOfDiscoveryDevices = 0 AndAlso Link.RemoteSiteReflector.HSSState.NumberOfDiscoveryDevices = 0)
            WaitForTheDiscoveryReads()
        End Try
    End Sub

    ''' <summary>
    ''' Lets the sites' HSS discovery reads that follow the link's coming up end (their stages are the run's too): waits
    ''' until neither site has reported them for five seconds.
    ''' </summary>
    Private Shared Sub WaitForTheDiscoveryReads()
        Dim last As DateTime = DateTime.Now
        Dim seen As New CDeviceReflection.DataUpdatedEventHandler(
            Sub(stage As GlobalConsts.eQueryStages)
                If stage = GlobalConsts.eQueryStages.GET_PRE_HSS_DISCOVERY OrElse stage = GlobalConsts.eQueryStages.GET_HSS_DISCOVERY Then last = DateTime.Now
            End Sub)
        AddHandler Link.LocalSiteReflector.DataUpdated, seen
        AddHandler Link.RemoteSiteReflector.DataUpdated, seen
        Try
            LinkFixture.Eventually(Function() (DateTime.Now - last).TotalSeconds > 5)
        Finally
            RemoveHandler Link.LocalSiteReflector.DataUpdated, seen
            RemoveHandler Link.RemoteSiteReflector.DataUpdated, seen
        End Try
    End Sub

    ''' <summary>Takes the link down and up again (the unit's session state), so that both sites are read anew, until read holds.</summary>
    Private Sub Relink(ByVal read As Func(Of Boolean))
        m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eUnknown).ToString())
        Assert.True(LinkFixture.Eventually(Function() Not Link.LinkManager.LinkAvailable), "the link is down")
        m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
        Assert.True(LinkFixture.Eventually(Function() Link.LinkManager.LinkAvailable AndAlso read()), "the link is up again, its sites read")
    End Sub

    ''' <summary>Runs Get Diagnostics (opened as frmMDI opens it) and returns the file it wrote.</summary>
    Private Function Diagnose() As String
        Dim diagnostics As frmGetDiagnostics = m_link.OpenFromMenu(Of frmGetDiagnostics)(Function() Member(Of ToolStripMenuItem)(m_link.Screen, "mnuHelpInfo"))
        Dim file As String = Path.Combine(Path.GetTempPath(), "link2000.diagnostics.txt")
        IO.File.Delete(file)
        Dim rows As ListView = Member(Of ListView)(diagnostics, "lvwCollect")
        m_link.Ui(Sub() Member(Of TextBox)(diagnostics, "lblFilePath").Text = file)
        m_link.Post(Sub() Member(Of ToolStripButton)(diagnostics, "tbbUpload").PerformClick())
        Try
            Assert.True(m_link.WaitFor(Function() IO.File.Exists(file), 120), m_link.Ui(Function() String.Join(" | ", rows.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ": " & i.SubItems(2).Text))))
            Return IO.File.ReadAllText(file)
        Finally
            m_link.CloseDialogs()
        End Try
    End Function

    ''' <summary>The site configuration enables its IDU VLAN button on each opening, the unit supporting IDU VLAN tagging.</summary>
    <Fact>
    Public Sub IduVlanButtonEnabledOnEachOpening()
        For opening As Integer = 1 To 3
            Dim dialog As frmCnfgMilRT2000 = m_link.OpenFromMenu(Of frmCnfgMilRT2000)(Function() m_link.Screen.mnuCfgRtLocal)
            Try
                Assert.True(m_link.WaitFor(Function() Member(Of Button)(dialog, "btnIduVLANConfiguration").Enabled, 60), "opening " & opening)
            Finally
                m_link.CloseDialogs()
            End Try
        Next
    End Sub

    ''' <summary>The ODU VLAN dialog loads the unit's port configuration and OK applies the egress mode chosen.</summary>
    <Fact>
    Public Sub OduVlanDialogLoadsAndApplies()
        Dim vlan As frmOduVlanConfiguration = Nothing
        m_link.Post(Sub()
                        vlan = New frmOduVlanConfiguration(GlobalConsts.eCommunityType.LOCAL, False)
                        vlan.ShowDialog()
                    End Sub)
        Dim egress As ComboBox = Nothing
        Assert.True(m_link.WaitFor(Function()
                                       egress = Member(Of ComboBox)(vlan, "cbxEgressPort")
                                       Return egress.SelectedValue IsNot Nothing
                                   End Function, 60), String.Join(" | ", m_link.Messages))
        Dim mode As Integer
        m_link.Ui(Sub()
                      egress.SelectedIndex = 1
                      mode = CInt(egress.SelectedValue)
                      Member(Of NumericalTextBox)(vlan, "m_EgressVLANId").Value = 100
                      Member(Of NumericalTextBox)(vlan, "m_EgressVLANPriority").Value = 3
                  End Sub)
        m_link.Post(Sub() Member(Of Button)(vlan, "btSave").PerformClick())
        Try
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000OduSrvVlanEgressMode") = mode.ToString(), 30), String.Join(" | ", m_link.Messages))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>The E1/T1 loopback dialog (created as frmMDI creates it) enables once both sites' loopback tables are read.</summary>
    <Fact>
    Public Sub LoopbackDialogEnables()
        Dim loopback As frmLoopback2000 = Nothing
        m_link.Post(Sub()
                        loopback = New frmLoopback2000(False)
                        loopback.ShowDialog()
                    End Sub)
        Try
            Assert.True(m_link.WaitFor(Function() loopback IsNot Nothing AndAlso loopback.Visible AndAlso loopback.Enabled, 60))
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub

    ''' <summary>Editing a trap destination and changing only its port to the one that another row of the same address uses is refused.</summary>
    <Fact>
    Public Sub TrapDestinationEditRefusesThePortOfAnotherRowOfTheSameAddress()
        For Each row As String In {"1", "2"}
            m_link.Unit.Set("winlink1000OduAdmHostsIp." & row, "192.0.2.50")
            m_link.Unit.Set("winlink1000OduAdmHostsPort." & row, "16" & row)
        Next
        Dim dialog As frmCnfgMilRT2000 = m_link.OpenFromMenu(Of frmCnfgMilRT2000)(Function() m_link.Screen.mnuCfgRtLocal)
        Try
            Assert.True(m_link.WaitFor(Function() dialog.Loaded AndAlso dialog.lvwListeners.Items(1).SubItems(1).Text = "162", 90), "the unit's trap destinations listed")
            ' The Management page (its node in the navigation tree), the second row, Edit.
            m_link.Ui(Sub()
                          dialog.tvwNavigation.SelectedNode = dialog.tvwNavigation.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(n.Nodes.Cast(Of TreeNode)())).First(Function(n) "eManagement".Equals(n.Tag))
                          dialog.lvwListeners.Items(1).Selected = True
                      End Sub)
            m_link.Post(Sub() Member(Of Button)(dialog, "btnEdit").PerformClick())
            Dim edit As frmHostIP = Nothing
            Assert.True(m_link.WaitFor(Function()
                                           edit = Application.OpenForms.OfType(Of frmHostIP)().FirstOrDefault(Function(f) f.Visible)
                                           Return edit IsNot Nothing
                                       End Function), "the trap destination dialog opened")
            m_link.Messages.Clear()
            m_link.Ui(Sub() edit.txtPort.Text = "161")
            m_link.Post(Sub() edit.btnOK.PerformClick())
            Assert.True(m_link.WaitFor(Function() m_link.Messages.Contains(GlobalResource.frmCnfgMilRTMsg_TrapDestExists), 10), "refused: " & String.Join(" | ", m_link.Messages))
            Assert.Equal("162", m_link.Unit.Get("winlink1000OduAdmHostsPort.2"))
        Finally
            m_link.CloseDialogs()
            For Each row As String In {"1", "2"}
                m_link.Unit.Set("winlink1000OduAdmHostsIp." & row, "0.0.0.0")
                m_link.Unit.Set("winlink1000OduAdmHostsPort." & row, "0")
            Next
        End Try
    End Sub

    ''' <summary>A control, menu item or field that a form keeps private.</summary>
    Friend Shared Function Member(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        For Each type As Type In {owner.GetType(), owner.GetType().BaseType}
            Dim p As PropertyInfo = type.GetProperty(name, flags)
            If p IsNot Nothing Then Return DirectCast(p.GetValue(owner), T)
            Dim f As FieldInfo = type.GetField(name, flags)
            If f IsNot Nothing Then Return DirectCast(f.GetValue(owner), T)
        Next
        Return Nothing
    End Function
End Class

''' <summary>The main screen of a 2000-series link (release 20.97) whose unit's own address is this machine.</summary>
Public NotInheritable Class SeltaVelLink2000
    Inherits SeltaVelLink

    Public Sub New()
        MyBase.New(True, "odu2KIntegratedAntenna", "20", "97", "127.0.0.1",
                   "winlink1000OduAirComboNumberOfSubBands=2", "winlink1000OduAirComboSwitchSubBand=1",
                   "winlink1000OduAirComboSubBandId.0=1", "winlink1000OduAirComboSubBandDescription.0=5.8 GHz", "winlink1000OduAirComboSubBandInstallFreq.0=5745",
                   "winlink1000OduAirComboSubBandAdminState.0=1", "winlink1000OduAirComboSubBandInstallationAllowed.0=1",
                   "winlink1000OduAirComboSubBandId.1=2", "winlink1000OduAirComboSubBandDescription.1=5.4 GHz", "winlink1000OduAirComboSubBandInstallFreq.1=5480",
                   "winlink1000OduAirComboSubBandAdminState.1=0", "winlink1000OduAirComboSubBandInstallationAllowed.1=1",
                   "winlink1000OduAgnCurrAlarmText.1=Alarm 1", "winlink1000OduAgnCurrAlarmText.2=Alarm 2", "winlink1000OduAgnCurrAlarmText.3=Alarm 3",
                   "winlink1000IduSrvEthActive=2", "winlink1000IduSrvActiveTrunks=3", "winlink1000IduAdmMountedTrunks=2", "winlink1000IduAdmVlanSupported=2",
                   "winlink1000OduAirCurrentRateCBW=20000", "winlink1000OduAirChannelBWAvail.1=1", "winlink1000OduAirChannelBWAvail.2=1",
                   "winlink1000OduAirChannelBWAvail.3=2", "winlink1000OduAirChannelBWAvail.4=1", "winlink1000OduAirChannelsAdminState.3=111",
                   "winlink1000OduAirSpectrumAnalysisOperState=2", "winlink1000OduAirNumberOfSpectrumChannels=2",
                   "winlink1000OduAirSpectrumChannelScanningTimestamp.1=100",
                   "winlink1000OduAirSpectrumChannelCompressed.1=0x000016710200000000A6A6A6A6A6A60100000000010000000001",
                   "winlink1000OduAirSpectrumChannelCompressed.2=0x000016760200000000ABABABABABAB0100000000010000000001",
                   "winlink1000OduAgnLastEventsNumber=1", "winlink1000OduAgnLastEventsText.1=Link established")
    End Sub
End Class

<CollectionDefinition("SeltaVel link 2000")>
Public Class SeltaVelLink2000Collection
    Implements ICollectionFixture(Of SeltaVelLink2000)
End Class

''' <summary>The link screen on a GPS sync unit (GSS), whose monitor shows the unit's satellites.</summary>
<Collection("SeltaVel link GSS")>
Public Class LinkSeriesGssTests
    Private ReadOnly m_link As SeltaVelLinkGss

    Public Sub New(ByVal link As SeltaVelLinkGss)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The monitor shows the unit's number of satellites, and reads it again when it changes.</summary>
    <Fact>
    Public Sub MonitorReadsAChangeOfSatellites()
        Dim satellites As Func(Of String) = Function() DirectCast(m_link.Screen.Controls.Find("m_ctlGSSMonitor", True)(0), BraveRo.ctlGSSMonitor).ValueText("Satellites")
        Assert.True(m_link.WaitFor(Function() satellites() = "7", 60), "first poll")
        m_link.Unit.Set("winlink1000OduAirHssNumSatellites", "9")
        Assert.True(m_link.WaitFor(Function() satellites() = "9", 30), m_link.Ui(satellites))
    End Sub
End Class

''' <summary>The main screen of a GPS sync unit (GSS) that sees seven satellites.</summary>
Public NotInheritable Class SeltaVelLinkGss
    Inherits SeltaVelLink

    Public Sub New()
        MyBase.New(True, "oduGSUExternalAntenna", "20", "97", "127.0.0.1", "winlink1000OduAirHssNumSatellites=7")
    End Sub
End Class

<CollectionDefinition("SeltaVel link GSS")>
Public Class SeltaVelLinkGssCollection
    Implements ICollectionFixture(Of SeltaVelLinkGss)
End Class

''' <summary>The singleton services the dialogs' backup asks the host for (016's factory holds 008's FTP logger).</summary>
Friend NotInheritable Class FtpLoggerFactory
    Implements ISingletoneServiceFactory

    Private ReadOnly m_logger As New WmuxDALCommon.FtpLoggerService()

    Public Function Service(Of T As {Class, ISingletoneService})() As T Implements ISingletoneServiceFactory.Service
        Return TryCast(m_logger, T)
    End Function

    Public Sub RemoveAllServices() Implements ISingletoneServiceFactory.RemoveAllServices
    End Sub

    Public Sub RemoveService(Of T As ISingletoneService)() Implements ISingletoneServiceFactory.RemoveService
    End Sub
End Class
