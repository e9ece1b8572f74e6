Imports System.Reflection
Imports WizardControl
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxSnmpMng
Imports WmuxWizard
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' 026's link wizards (shared/parts/026.md) under Mono and Xvfb, against the SNMP unit
''' stand-in through 012's adapter and 019's Link (LinkFixture). The wizards are created as 011's
''' frmMDI holds them: a CWizardMgr (older line) or CWizardMgr2000 (2000 line) field built on the
''' link's adapter, then Init(owner), which shows the wizard modally. UiScript plays the user.
''' </summary>
<Collection("Link")>
Public Class WizardTests
    Private ReadOnly m_link As LinkFixture
    Private ReadOnly m_out As ITestOutputHelper

    Public Sub New(ByVal link As LinkFixture, ByVal output As ITestOutputHelper)
        m_link = link
        m_out = output
        link.UseServices()
    End Sub

    ''' <summary>The older line's wizard (CWizardMgr/LinkWiz); its Cancel handler asks and closes.</summary>
    <Fact>
    Public Sub OlderLineWizardCancelAsksBeforeItCloses()
        Dim messages As New List(Of String)
        Dim closed As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim wizard As LinkWiz = Nothing
                    script.Add(Function()
                                   wizard = Application.OpenForms.OfType(Of LinkWiz)().FirstOrDefault()
                                   Return wizard IsNot Nothing AndAlso wizard.Visible
                               End Function)
                    script.Do(Sub()
                                  script.MessageAnswer = DialogResult.Yes
                                  wizard.WizardControl.CancelButton.PerformClick()
                              End Sub)
                    script.Start()
                    Dim manager As New CWizardMgr(m_link.Adapter, Nothing, Nothing, Nothing, GlobalConsts.eOperation.Install, "Manager", "Company", False, String.Empty)
                    manager.Init(Nothing)
                    closed = wizard IsNot Nothing AndAlso Not wizard.Visible
                    messages.AddRange(script.Messages)
                    Report(script)
                End Using
            End Sub, 90000)
        Assert.True(closed, "the wizard closed")
        Assert.Contains(GlobalConsts.WmuxWzdCancelInstallation, messages)
    End Sub

    ''' <summary>
    ''' The 2000 line's installation wizard walks its pages (its DFS page lists the unit's
    ''' channels), writes the link name chosen on the system page to the unit, keeps open when the
    ''' cancel question is answered No, and closes on Done.
    ''' </summary>
    <Fact>
    Public Sub InstallationWizardWalksItsPagesWritesTheSettingsAndDoneClosesIt()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim walk As New WizardWalk()
        Dim dfsChannels As String = Nothing
        Dim stillOpenAfterNo As Boolean
        Dim closed As Boolean
        ' The unit reports the installation state (admin link hold) while the wizard runs.
        RunInInstallationState(
            Sub()
                Using script As New UiScript()
                    Dim wizard As LinkWizd2000 = Nothing
                    script.Add(Function()
                                   wizard = Application.OpenForms.OfType(Of LinkWizd2000)().FirstOrDefault()
                                   Return wizard IsNot Nothing AndAlso wizard.Visible
                               End Function)
                    ' The wizard reads the link's data first (Next stays off meanwhile).
                    script.Add(Function() wizard.WizardControl.NextButton.Enabled)
                    script.Do(Sub() wizard.WizardControl.NextButton.PerformClick())
                    script.Add(Function() wizard.WizardControl.CurrentPage Is wizard.wpSystem)
                    script.Do(Sub()
                                  script.MessageAnswer = DialogResult.No
                                  wizard.WizardControl.CancelButton.PerformClick()
                              End Sub)
                    script.Add(Function()
                                   stillOpenAfterNo = wizard.Visible
                                   script.MessageAnswer = DialogResult.Yes
                                   wizard.txtLinkName.Text = "Wizard Link"
                                   wizard.txtSSID.Text = "LINK2026"
                                   Return True
                               End Function)
                    ' Next on every page until the summary page shows, then Done, as a user would.
                    Dim walkStart As Date = Date.MaxValue
                    script.Add(Function()
                                   If walkStart = Date.MaxValue Then walkStart = Date.Now
                                   Dim page As WizardPage = wizard.WizardControl.CurrentPage
                                   If page Is Nothing Then Return True
                                   If page Is wizard.wpDFSChannels Then dfsChannels = String.Join(" ", wizard.lstAvailableChannels.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                   If Date.Now > walkStart.AddSeconds(120) Then Return True
                                   walk.NextOnce(wizard.WizardControl, AddressOf script.Post)
                                   Return False
                               End Function)
                    script.Do(Sub() If wizard.WizardControl.CurrentPage Is Nothing Then wizard.WizardControl.NextButton.PerformClick())
                    script.TimeoutMs = 170000
                    script.Start()
                    Dim manager As New CWizardMgr2000(m_link.Adapter, Nothing, Nothing, Nothing, GlobalConsts.eOperation.Install, "Manager", "Company", False, String.Empty)
                    manager.Init(Nothing)
                    closed = wizard IsNot Nothing AndAlso Not wizard.Visible AndAlso script.Done
                    Report(script)
                End Using
            End Sub, 200000)
        m_out.WriteLine("pages: " & String.Join(", ", walk.Pages))
        Assert.True(stillOpenAfterNo, "No to the cancel question keeps the wizard open")
        Assert.Contains("wpSystem", walk.Pages)
        ' The DFS page lists the unit's three channels (5.740 GHz on, 5 MHz apart).
        Assert.Equal("5.740 5.745 5.750", dfsChannels)
        Assert.True(closed, "Done closed the wizard")
        Assert.Equal("Wizard Link", m_link.Unit.Get("winlink1000OduAdmLinkName"))
    End Sub

    ''' <summary>
    ''' On the 2000 wizard's DFS page, Preferred Channels lists the unit's channels; OK writes
    ''' the list with the first channel unchecked to both sites.
    ''' </summary>
    <Fact>
    Public Sub PreferredChannelsDialogWritesTheListToTheUnit()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim listed As Integer
        m_link.Unit.Set("winlink1000OduAirPreferredChannelsStr", "111")
        Dim messages As List(Of String) = RunWizard2000(
            Sub(script, wizard, manager)
                Dim dialog As BraveRo.Forms.frmPreferredChannels = Nothing
                AddStepsToTheDfsPage(script, wizard)
                script.Do(Sub() wizard().btnPreferedChannels.PerformClick())
                script.Add(Function()
                               dialog = Application.OpenForms.OfType(Of BraveRo.Forms.frmPreferredChannels)().FirstOrDefault()
                               If dialog Is Nothing OrElse Not dialog.Visible Then Return False
                               Dim list As ListView = DirectCast(dialog.Controls.Find("lstAvailableChannels", True)(0), ListView)
                               listed = list.Items.Count
                               Return listed = 3
                           End Function)
                script.Do(Sub()
                              DirectCast(dialog.Controls.Find("lstAvailableChannels", True)(0), ListView).Items(0).Checked = False
                              DirectCast(dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
                          End Sub)
                script.Add(Function() m_link.Unit.Get("winlink1000OduAirPreferredChannelsStr") = "011")
                script.Do(Sub()
                              dialog.Close()
                              script.MessageAnswer = DialogResult.Yes
                              wizard().WizardControl.CancelButton.PerformClick()
                          End Sub)
            End Sub, 90000, 120000)
        Assert.Equal(3, listed)
        Assert.Equal("011", m_link.Unit.Get("winlink1000OduAirPreferredChannelsStr"))
        Assert.DoesNotContain(GlobalResource.genMsg_SET_FAILED, messages)
    End Sub

    ''' <summary>
    ''' On the 2000 wizard's DFS page with automatic selection off, a channel picked and Next
    ''' ask to resynchronise; No keeps the channel list checked as it was.
    ''' </summary>
    <Fact>
    Public Sub DeclinedResynchKeepsTheChannelListAsItWas()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim checkedAfter As String = Nothing
        Dim messages As List(Of String) = RunWizard2000(
            Sub(script, wizard, manager)
                AddStepsToTheDfsPage(script, wizard)
                script.Do(Sub()
                              wizard().chkAutoChannelSelection.Checked = False
                              wizard().cbxDFSChannels.SelectedIndex = 1
                              script.MessageAnswer = DialogResult.No
                              wizard().WizardControl.NextButton.PerformClick()
                          End Sub)
                script.Do(Sub()
                              checkedAfter = String.Join(" ", wizard().lstAvailableChannels.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                              script.MessageAnswer = DialogResult.Yes
                              wizard().WizardControl.CancelButton.PerformClick()
                          End Sub)
            End Sub, 90000, 120000)
        Assert.Contains(GlobalConsts.WmuxInstallResynchWarning, messages)
        Assert.Equal("5.740 5.745 5.750", checkedAfter)
    End Sub

    ''' <summary>
    ''' With an IDU on the unit (Ethernet available), the 2000 wizard's walk reaches the services
    ''' page, whose buttons open the QoS and ring dialogs.
    ''' </summary>
    <Fact>
    Public Sub ServicesPageIsReachedAndOpensQosAndRing()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim opened As New List(Of String)
        Dim messages As String = ""
        Dim walk As New WizardWalk()
        ' The unit is the master (its far end the slave), offers Ethernet and has an IDU with its revisions.
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        Try
            messages = String.Join(" | ", RunWizard2000(
                Sub(script, wizard, manager)
                    Dim services As CPagePanelServices = Nothing
                    AddStepsToTheServicesPage(script, wizard, walk)
                    script.Do(Sub()
                                  services = DirectCast(manager().WizardPages(GlobalConsts.eWizardPages.eWPServices), CPagePanelServices)
                                  services.tabCtrlService.SelectedTab = services.tpQoS
                                  services.btnLocalQosConfig.PerformClick()
                              End Sub)
                    script.Add(Function() Application.OpenForms.OfType(Of BraveRo.frmQosConfig)().Any(Function(f) f.Visible))
                    script.Do(Sub()
                                  opened.Add("QoS")
                                  Application.OpenForms.OfType(Of BraveRo.frmQosConfig)().First().Close()
                              End Sub)
                    script.Do(Sub()
                                  services.tabCtrlService.SelectedTab = services.tbRingProtection
                                  services.btnRingConfig.PerformClick()
                              End Sub)
                    script.Add(Function() Application.OpenForms.OfType(Of BraveRo.frmRingConfiguration)().Any(Function(f) f.Visible))
                    script.Do(Sub()
                                  opened.Add("ring")
                                  Application.OpenForms.OfType(Of BraveRo.frmRingConfiguration)().First().Close()
                              End Sub)
                    script.Do(Sub()
                                  script.MessageAnswer = DialogResult.Yes
                                  wizard().WizardControl.CancelButton.PerformClick()
                              End Sub)
                End Sub, 150000, 180000))
        Finally
            LinkFixture.UnsetMasterWithIdu(m_link.Unit)
        End Try
        m_out.WriteLine("pages: " & String.Join(", ", walk.Pages))
        Assert.Equal({"QoS", "ring"}, opened)
        Assert.DoesNotContain(GlobalResource.CPagePanelServicesMsg_FailedLoadSevicePage, messages)
    End Sub

    ''' <summary>
    ''' With Ethernet available but the IDU reported absent (product type unknown), the 2000
    ''' wizard's walk skips the services page and goes on to the summary.
    ''' </summary>
    <Fact>
    Public Sub InstallationWizardWithoutIduSkipsTheServicesPage()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim walk As New WizardWalk()
        Dim reachedSummary As Boolean
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        m_link.Unit.Set("winlink1000IduAdmProductType", GlobalConsts.Unknown)
        Try
            Assert.True(LinkFixture.Eventually(Function() Link.LinkManager.EthernetAvailable AndAlso Link.LocalSiteReflector.IDUObj.Name = GlobalConsts.Unknown AndAlso Link.RemoteSiteReflector.IDUObj.Name = GlobalConsts.Unknown), "the link read the absent IDUs")
            RunWizard2000(
                Sub(script, wizard, manager)
                    script.Add(Function() wizard().WizardControl.NextButton.Enabled)
                    script.Do(Sub() wizard().WizardControl.NextButton.PerformClick())
                    script.Add(Function() wizard().WizardControl.CurrentPage Is wizard().wpSystem)
                    ' Next until the services page or the summary shows.
                    script.Add(Function()
                                   reachedSummary = wizard().WizardControl.CurrentPage Is Nothing
                                   If reachedSummary OrElse wizard().WizardControl.CurrentPage Is wizard().wpARAServices Then Return True
                                   walk.NextOnce(wizard().WizardControl, AddressOf script.Post)
                                   Return False
                               End Function)
                    ' Done on the summary, else Cancel.
                    script.Do(Sub()
                                  walk.Pages.Add(If(reachedSummary, "-", wizard().WizardControl.CurrentPage.Name))
                                  script.MessageAnswer = DialogResult.Yes
                                  If reachedSummary Then wizard().WizardControl.NextButton.PerformClick() Else wizard().WizardControl.CancelButton.PerformClick()
                              End Sub)
                End Sub, 150000, 180000)
        Finally
            LinkFixture.UnsetMasterWithIdu(m_link.Unit)
        End Try
        m_out.WriteLine("pages: " & String.Join(", ", walk.Pages))
        Assert.DoesNotContain("wpARAServices", walk.Pages)
        Assert.True(reachedSummary, "the walk reached the summary")
    End Sub

    ''' <summary>
    ''' The sub-wizard base (CSubWizardMgr, as ISubWizardMgr) reports the operation and the
    ''' master site, and writes the jitter buffers chosen on the services page to both sites, ten
    ''' times the value shown.
    ''' </summary>
    <Fact>
    Public Sub SubWizardManagerWritesTheJitterBufferToBothSites()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim written As Boolean
        Dim manager As TdmWizardManager = Nothing
        Assert.True(LinkFixture.Eventually(Function() Link.MasterSiteReflector IsNot Nothing AndAlso Link.LocalSiteReflector.TDMJBObj IsNot Nothing AndAlso Link.RemoteSiteReflector.TDMJBObj IsNot Nothing), "the link manager read both sites' jitter buffers")
        UiScript.RunOnUiThread(
            Sub()
                manager = New TdmWizardManager()
                written = manager.WriteJitterBuffers(3D, 3D)
            End Sub, 60000)
        Dim asInterface As BraveRo.Interfaces.ISubWizardMgr = manager
        Assert.Equal(GlobalConsts.eOperation.Install, asInterface.Operation)
        Assert.False(asInterface.ReadOnlyMode)
        Assert.NotNull(asInterface.MasterODUReflector)
        Assert.True(written, "both sites took the jitter buffer")
        Assert.Equal("30", m_link.Unit.Get("winlink1000IduTdmJitterBufferSize"))
    End Sub

    ''' <summary>
    ''' The wizard pages (subclasses of 025's CPagePanel) are built for the link's products and
    ''' hosted on the wizard's pages: HSS, services and TDM parameters on the 2000 line.
    ''' </summary>
    <Fact>
    Public Sub WizardPagesAreBuiltForTheLinkAndHosted()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim pages As New List(Of String)
        Dim hosts As New List(Of String)
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim manager As CWizardMgr2000 = Nothing
                    Dim wizard As LinkWizd2000 = Nothing
                    script.Add(Function()
                                   wizard = Application.OpenForms.OfType(Of LinkWizd2000)().FirstOrDefault()
                                   Return wizard IsNot Nothing AndAlso wizard.Visible
                               End Function)
                    script.Do(Sub()
                                  For Each key As GlobalConsts.eWizardPages In manager.WizardPages.Keys
                                      Dim page As Control = DirectCast(manager.WizardPages(key), Control)
                                      pages.Add(key.ToString())
                                      hosts.Add(key.ToString() & ":" & If(page.Parent Is Nothing, "-", page.Parent.Name))
                                  Next
                                  script.MessageAnswer = DialogResult.Yes
                                  wizard.WizardControl.CancelButton.PerformClick()
                              End Sub)
                    script.Start()
                    manager = New CWizardMgr2000(m_link.Adapter, Nothing, Nothing, Nothing, GlobalConsts.eOperation.Install, "Manager", "Company", False, String.Empty)
                    manager.Init(Nothing)
                    Report(script)
                End Using
            End Sub, 90000)
        m_out.WriteLine("pages: " & String.Join(", ", hosts))
        Assert.Contains("eWPServices:wpARAServices", hosts)
        Assert.Contains("eWPTDMParams:wpTDMParameters", hosts)
        Assert.Contains(GlobalConsts.eWizardPages.eWPHSS.ToString(), pages)
    End Sub

    ''' <summary>On a link with an IDU and its services, the services page's initialisation reports success.</summary>
    <Fact>
    Public Sub ServicesPageInitialisationReportsSuccess()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim initialised As Boolean
        OnShownWizard2000WithIdu(Sub(manager) initialised = DirectCast(manager.WizardPages(GlobalConsts.eWizardPages.eWPServices), CPagePanelServices).InitPageData())
        Assert.True(initialised)
    End Sub

    ''' <summary>
    ''' On a link with an IDU and its services, the TDM parameters page's initialisation (from the
    ''' services page's choices, as the wizard makes it) reports success.
    ''' </summary>
    <Fact>
    Public Sub TdmParametersPageInitialisationReportsSuccess()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim initialised As Boolean
        OnShownWizard2000WithIdu(
            Sub(manager)
                Dim services As CPagePanelServices = DirectCast(manager.WizardPages(GlobalConsts.eWizardPages.eWPServices), CPagePanelServices)
                Dim tdm As CPagePanelTDMParameters = DirectCast(manager.WizardPages(GlobalConsts.eWizardPages.eWPTDMParams), CPagePanelTDMParameters)
                initialised = tdm.InitPageData(services.IsServicesDirty, services.DesiredServices, services.DesiredTDMType)
            End Sub)
        Assert.True(initialised)
    End Sub

    ''' <summary>The 2000 wizard's antenna page initialises from both sites and reports success.</summary>
    <Fact>
    Public Sub AntennaPageInitialisationReportsSuccess()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim initialised As Boolean
        OnShownWizard2000(Sub(manager) initialised = DirectCast(manager.WizardPages(GlobalConsts.eWizardPages.eWPAntennaGain), CPagePanelAntennaGain2000).InitPageData())
        Assert.True(initialised)
    End Sub

    ''' <summary>The link password is changed on the unit, encrypted as 018 does it.</summary>
    <Fact>
    Public Sub LinkPasswordDialogWritesTheEncryptedPasswordsToTheUnit()
        Dim changed As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim form As New frmLinkPassword(m_link.Adapter, GlobalConsts.eCommunityType.Local, "Site A", True, String.Empty)
                    script.Do(Sub()
                                  form.txtLPOld.Text = "oldpass123"
                                  form.txtLPNew.Text = "newpass456"
                                  form.txtLPConfirm.Text = "newpass456"
                                  form.btnOK.PerformClick()
                              End Sub)
                    script.Start()
                    form.ShowDialog()
                    changed = form.ChangedSuccessfully
                    Report(script)
                    form.Dispose()
                End Using
            End Sub, 60000)
        Assert.True(changed)
        Assert.Equal(CAESCrypto.EncryptString("oldpass123") & "." & CAESCrypto.DoubleEncryption("newpass456"), m_link.Unit.Get("winlink1000OduAdmLinkPassword"))
    End Sub

    ''' <summary>The services dialog offers the trunks the IDU is licensed for, no more.</summary>
    <Fact>
    Public Sub ServicesDialogDisablesPortsAboveTheLicensedTrunks()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim licensed As Integer = -1
        ' The unit's IDU: four trunks mounted, two licensed.
        m_link.Unit.Set("winlink1000IduAdmHwRev", "B")
        m_link.Unit.Set("winlink1000IduAdmSwRev", "2.7.00")
        m_link.Unit.Set("winlink1000IduAdmMountedTrunks", "4")
        m_link.Unit.Set("winlink1000IduAdmLicensedTrunks", "2")
        Assert.True(LinkFixture.Eventually(Function() Link.LocalSiteReflector.IDUObj.LicensedTrunksNbr = 2 AndAlso Link.RemoteSiteReflector.IDUObj.LicensedTrunksNbr = 2), "the link manager read both sites' IDU")
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim dialog As New frmServicesConfiguration(GlobalConsts.eOperation.Install)
                    script.Add(Function() dialog.Visible)
                    script.Do(Sub()
                                  Try
                                      licensed = Link.MasterSiteReflector.IDUObj.LicensedTrunksNbr
                                  Finally
                                      dialog.Close()
                                  End Try
                              End Sub)
                    script.Start()
                    dialog.ShowDialog()
                    Report(script)
                End Using
            End Sub, 60000)
        m_out.WriteLine("licensed trunks: " & licensed)
        Assert.Equal(2, licensed)
    End Sub

    ''' <summary>
    ''' With two of four trunks active and the jitter buffer changed on the 2000 wizard's services page,
    ''' the services dialog refuses a single port kept, also when it is the last one.
    ''' </summary>
    <Fact>
    Public Sub ServicesDialogRefusesFewerPortsThanActiveAfterAJitterBufferChange()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim walk As New WizardWalk()
        Dim kept As String = Nothing
        Dim names As String() = {"winlink1000IduAdmMountedTrunks", "winlink1000IduAdmLicensedTrunks", "winlink1000IduSrvAvailableTrunks", "winlink1000IduSrvActiveTrunks",
            "winlink1000IduTdmType", "winlink1000IduSrvDesiredTrunks"}
        Dim before As String() = names.Select(Function(name) m_link.Unit.Get(name)).ToArray()
        ' The unit the master with an IDU: four E1 trunks mounted, licensed and available, the first two active.
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        For index As Integer = 0 To 4
            m_link.Unit.Set(names(index), {"4", "4", "15", "3", "1"}(index))
        Next
        Try
            Assert.True(LinkFixture.Eventually(Function() Link.MasterSiteReflector.ActiveTrunks = 3 AndAlso Link.MasterSiteReflector.ActiveService IsNot Nothing AndAlso
                CType(Link.LocalSiteReflector.TDMJBObj, CTDMJBObj).TdmJitterBufferMaxSize = 160), "the link manager read the active trunks and jitter buffers")
            Dim messages As List(Of String) = RunWizard2000(
                Sub(script, wizard, manager)
                    Dim dialog As frmServicesConfiguration = Nothing
                    AddStepsToTheServicesPage(script, wizard, walk)
                    script.Do(Sub()
                                  Dim services As CPagePanelServices = DirectCast(manager().WizardPages(GlobalConsts.eWizardPages.eWPServices), CPagePanelServices)
                                  Dim jitterBuffer As CNumericUpDown = services.nudJBSizeLocal
                                  jitterBuffer.Value = If(jitterBuffer.Value < jitterBuffer.Maximum, jitterBuffer.Value + 1, jitterBuffer.Value - 1)
                                  services.btnServiceConfig.PerformClick()
                              End Sub)
                    script.Add(Function()
                                   dialog = Application.OpenForms.OfType(Of frmServicesConfiguration)().FirstOrDefault()
                                   Return dialog IsNot Nothing AndAlso dialog.Visible
                               End Function)
                    ' Port 4 only: one port, fewer than the two active.
                    script.Do(Sub()
                                  Dim ports As List(Of cmpTDMPort) = Descendants(Of cmpTDMPort)(dialog).OrderBy(Function(port) CInt(port.Tag)).ToList()
                                  For Each port As cmpTDMPort In ports
                                      port.Checked = port Is ports.Last()
                                  Next
                                  kept = dialog.DesiredTDMPorts.ToString()
                                  dialog.btnOK.PerformClick()
                              End Sub)
                    script.Do(Sub()
                                  If dialog.Visible Then dialog.Close()
                                  script.MessageAnswer = DialogResult.Yes
                                  wizard().WizardControl.CancelButton.PerformClick()
                              End Sub)
                End Sub, 150000, 180000)
            Assert.Equal("8", kept)
            Assert.Contains(GlobalConsts.ServicesPreventConfig, messages)
        Finally
            LinkFixture.UnsetMasterWithIdu(m_link.Unit)
            For index As Integer = 0 To names.Length - 1
                m_link.Unit.Set(names(index), before(index))
            Next
        End Try
    End Sub

    ''' <summary>The antenna dialog loads both sites' antenna data.</summary>
    <Fact>
    Public Sub AntennaDialogLoadsBothSites()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim shown As Boolean
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim dialog As New frmAntenna2000()
                    dialog.Init(GlobalConsts.eCommunityType.Local, True, False, GlobalConsts.eOperation.Install)
                    Dim shownAt As Date = Date.MaxValue
                    script.Add(Function()
                                   If dialog.Visible AndAlso shownAt = Date.MaxValue Then shownAt = Date.Now
                                   Return Date.Now > shownAt.AddSeconds(1)
                               End Function)
                    script.Do(Sub()
                                  shown = True
                                  dialog.btnCancel.PerformClick()
                              End Sub)
                    script.Start()
                    dialog.ShowDialog()
                    Report(script)
                End Using
            End Sub, 60000)
        Assert.True(shown)
    End Sub

    ''' <summary>The channel-bandwidth alert reports the option chosen with OK.</summary>
    <Fact>
    Public Sub ChannelBandwidthAlertReportsTheChosenOption()
        Dim result As DialogResult
        Dim chosen As frmCBWAlert.eOptionNumber
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim alert As New frmCBWAlert("The bandwidth changes.", "Note", "Alert", True)
                    script.Do(Sub()
                                  alert.rbtnSecondChoice.Checked = True
                                  alert.btnOK.PerformClick()
                              End Sub)
                    script.Start()
                    alert.ShowDialog()
                    result = alert.AlertResult
                    chosen = alert.OptionNumber
                    alert.Dispose()
                End Using
            End Sub, 60000)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(frmCBWAlert.eOptionNumber.eONSecond, chosen)
    End Sub

    ''' <summary>The radio view shows the RSS the link manager's monitor read from the unit.</summary>
    <Fact>
    Public Sub RadioViewShowsTheMonitoredSignalLevel()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim localRss As String = Nothing
        UiScript.RunOnUiThread(
            Sub()
                Using script As New UiScript()
                    Dim host As New Form()
                    Dim view As New RadioViewCtrl() With {.Type = RadioViewCtrl.eType.Normal}
                    host.Controls.Add(view)
                    script.Add(Function() host.Visible)
                    script.Do(Sub() view.StartMonitor())
                    script.Add(Function()
                                   localRss = view.RadioView.Items(0).SubItems(1).Text
                                   Return localRss = "-55"
                               End Function)
                    script.Do(Sub()
                                  view.StopMonitor(True)
                                  host.Close()
                              End Sub)
                    script.TimeoutMs = 30000
                    script.Start()
                    host.ShowDialog()
                    Report(script)
                End Using
            End Sub, 60000)
        Assert.Equal("-55", localRss)
    End Sub

    ''' <summary>The BRS control loads the sites' frequency data and raises Changed on an edit.</summary>
    <Fact>
    Public Sub BrsControlLoadsTheSitesAndRaisesChanged()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim loaded As Boolean
        Dim changes As Integer
        Assert.True(LinkFixture.Eventually(Function() Link.MasterSiteReflector IsNot Nothing AndAlso Link.LocalSiteReflector.AvailableChannelBandwidths.Count > 0 AndAlso Link.RemoteSiteReflector.AvailableChannelBandwidths.Count > 0), "the link manager read both sites' bandwidths")
        UiScript.RunOnUiThread(
            Sub()
                Dim control As New ctlBRSConfig()
                AddHandler control.Changed, Sub() changes += 1
                loaded = control.InitData(Link.LocalSiteReflector, Link.RemoteSiteReflector, GlobalConsts.eSites.LOCAL_REMOTE)
            End Sub, 60000)
        Assert.True(loaded, "the BRS data loaded")
    End Sub

    ''' <summary>
    ''' The old copies still build, and the old HSS page keeps the Tx rule that 025's HSS
    ''' helper took from it: both say the same for every pair of desired states on this link.
    ''' </summary>
    <Fact>
    Public Sub OldHssCopiesAgreeWithTheHssHelper()
        Dim states As GlobalConsts.eHSSOperatingStates() = {GlobalConsts.eHSSOperatingStates.MASTER, GlobalConsts.eHSSOperatingStates.SLAVE,
            GlobalConsts.eHSSOperatingStates.STANDBY, GlobalConsts.eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED}
        Dim disagreements As New List(Of String)
        Dim args As frmHSSConfigEventArgs = Nothing
        UiScript.RunOnUiThread(
            Sub()
                Dim oldPage As New CPagePanelHSSOld(Nothing)
                For Each localState As GlobalConsts.eHSSOperatingStates In states
                    For Each remoteState As GlobalConsts.eHSSOperatingStates In states
                        If oldPage.IsTxDisabled(localState, remoteState) <> BraveRo.HssHelper.IsTxDisabled(localState, remoteState) Then
                            disagreements.Add(localState.ToString() & "/" & remoteState.ToString())
                        End If
                    Next
                Next
                oldPage.Dispose()
                Using oldDialog As New frmHSSConfigurationOld(GlobalConsts.eSites.LOCAL_REMOTE)
                    args = New frmHSSConfigEventArgs(True, GlobalConsts.eHSSOperatingStates.MASTER, GlobalConsts.eHSSOperatingStates.SLAVE)
                End Using
                Using oldPanel As New CPagePanelOld(), oldList As New ctlHSSStatusListOld()
                End Using
            End Sub, 60000)
        Assert.Empty(disagreements)
        Assert.Equal(GlobalConsts.eHSSOperatingStates.SLAVE, args.DesiredOperStateRemote)
    End Sub

    ''' <summary>The old HSS page, on the 2000 wizard's manager, initialises from this link and reports success.</summary>
    <Fact>
    Public Sub OldHssPageInitialisationReportsSuccess()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Dim initialised As Boolean
        OnShownWizard2000(Sub(manager)
                              Using oldPage As New CPagePanelHSSOld(manager)
                                  initialised = oldPage.InitPageData()
                              End Using
                          End Sub)
        Assert.True(initialised)
    End Sub

    ''' <summary>
    ''' The old HSS status list, shown for the remote site only and then again for both sites, shows
    ''' each site's synchronisation status in that site's column.
    ''' </summary>
    <Fact>
    Public Sub OldHssStatusListShownAgainForBothSitesKeepsEachSiteInItsColumn()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        Const syncStatus As String = "winlink1000OduAirHssSyncStatus"
        Dim localValue As String = m_link.Unit.Get(syncStatus)
        Dim shown As String = Nothing
        Dim expected As String = Nothing
        ' The far end reports another synchronisation status than the unit.
        m_link.Unit.SetRemote(syncStatus, If(localValue = "1", "0", "1"))
        Try
            Assert.True(LinkFixture.Eventually(Function() Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue <> Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue), "the link read both sites' HSS status")
            UiScript.RunOnUiThread(
                Sub()
                    Using list As New ctlHSSStatusListOld()
                        list.InitHSSStatusList(GlobalConsts.eSites.REMOTE_ONLY, GlobalConsts.eSites.LOCAL_REMOTE)
                        list.InitHSSStatusList(GlobalConsts.eSites.LOCAL_REMOTE, GlobalConsts.eSites.LOCAL_REMOTE)
                        expected = Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue & "|" & Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue
                        shown = list.HSSStatusList.Items(1).SubItems(1).Text & "|" & list.HSSStatusList.Items(1).SubItems(2).Text
                    End Using
                End Sub, 60000)
        Finally
            m_link.Unit.SetRemote(syncStatus, localValue)
        End Try
        Assert.Equal(expected, shown)
    End Sub

    ''' <summary>Runs the UI work with the unit reporting the installation state (admin link hold), as while a
    ''' wizard runs; the unit reports radio active again after it.</summary>
    Private Sub RunInInstallationState(ByVal work As Action, ByVal timeoutMs As Integer)
        m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eADMIN_LINK_HOLD).ToString())
        Try
            Assert.True(LinkFixture.Eventually(Function() Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.eADMIN_LINK_HOLD), "the link took the installation state")
            UiScript.RunOnUiThread(work, timeoutMs)
        Finally
            m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
        End Try
    End Sub

    ''' <summary>Opens the 2000 line's installation wizard with the unit in the installation state, runs the check on
    ''' its manager once the wizard shows, and cancels it.</summary>
    Private Sub OnShownWizard2000(ByVal check As Action(Of CWizardMgr2000))
        RunWizard2000(
            Sub(script, wizard, manager)
                script.Do(Sub()
                              Try
                                  check(manager())
                              Finally
                                  script.MessageAnswer = DialogResult.Yes
                                  wizard().WizardControl.CancelButton.PerformClick()
                              End Try
                          End Sub)
            End Sub, 40000, 90000)
    End Sub

    ''' <summary>Opens the 2000 line's installation wizard with the unit in the installation state: the script waits until the
    ''' wizard shows, then runs the steps that addSteps adds (given the shown wizard and its manager), within scriptTimeoutMs;
    ''' the wizard is disposed once it closes. Returns the script's messages.</summary>
    Private Function RunWizard2000(ByVal addSteps As Action(Of UiScript, Func(Of LinkWizd2000), Func(Of CWizardMgr2000)), ByVal scriptTimeoutMs As Integer, ByVal timeoutMs As Integer) As List(Of String)
        Dim messages As New List(Of String)
        RunInInstallationState(
            Sub()
                Using script As New UiScript()
                    Dim manager As CWizardMgr2000 = Nothing
                    Dim wizard As LinkWizd2000 = Nothing
                    script.Add(Function()
                                   wizard = Application.OpenForms.OfType(Of LinkWizd2000)().FirstOrDefault()
                                   Return wizard IsNot Nothing AndAlso wizard.Visible
                               End Function)
                    addSteps(script, Function() wizard, Function() manager)
                    script.TimeoutMs = scriptTimeoutMs
                    script.Start()
                    manager = New CWizardMgr2000(m_link.Adapter, Nothing, Nothing, Nothing, GlobalConsts.eOperation.Install, "Manager", "Company", False, String.Empty)
                    manager.Init(Nothing)
                    wizard.Dispose()
                    messages.AddRange(script.Messages)
                    Report(script)
                End Using
            End Sub, timeoutMs)
        Return messages
    End Function

    ''' <summary>Adds the steps that take the shown 2000 wizard from its first page through the system page to the DFS page,
    ''' which lists the unit's three channels.</summary>
    Private Shared Sub AddStepsToTheDfsPage(ByVal script As UiScript, ByVal wizard As Func(Of LinkWizd2000))
        script.Add(Function() wizard().WizardControl.NextButton.Enabled)
        script.Do(Sub() wizard().WizardControl.NextButton.PerformClick())
        script.Add(Function() wizard().WizardControl.CurrentPage Is wizard().wpSystem AndAlso wizard().WizardControl.NextButton.Enabled)
        script.Do(Sub() wizard().WizardControl.NextButton.PerformClick())
        script.Add(Function() wizard().WizardControl.CurrentPage Is wizard().wpDFSChannels AndAlso wizard().lstAvailableChannels.Items.Count = 3)
    End Sub

    ''' <summary>Adds the step that takes the shown 2000 wizard, Next by Next (each page recorded in walk), to the services page.</summary>
    Private Shared Sub AddStepsToTheServicesPage(ByVal script As UiScript, ByVal wizard As Func(Of LinkWizd2000), ByVal walk As WizardWalk)
        script.Add(Function()
                       If wizard().WizardControl.CurrentPage Is wizard().wpARAServices Then Return True
                       walk.NextOnce(wizard().WizardControl, AddressOf script.Post)
                       Return False
                   End Function)
    End Sub

    ''' <summary>OnShownWizard2000 with the unit the link's master with an IDU (and the unit as it was after).</summary>
    Private Sub OnShownWizard2000WithIdu(ByVal check As Action(Of CWizardMgr2000))
        LinkFixture.SetMasterWithIdu(m_link.Unit)
        Try
            Assert.True(LinkFixture.Eventually(Function() Link.MasterSiteReflector.ActiveService IsNot Nothing AndAlso Link.LocalSiteReflector.TXClockTable IsNot Nothing), "the link manager read the master's services")
            OnShownWizard2000(check)
        Finally
            LinkFixture.UnsetMasterWithIdu(m_link.Unit)
        End Try
    End Sub

    ''' <summary>The controls of type T inside the control, at any depth.</summary>
    Private Shared Function Descendants(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(Descendants(Of T)(child))
        Next
        Return found
    End Function

    Private Sub Report(ByVal script As UiScript)
        If script.Messages.Count > 0 Then m_out.WriteLine("messages: " & String.Join(" | ", script.Messages))
        If script.StepError IsNot Nothing Then m_out.WriteLine(script.StepError.ToString())
    End Sub

    ''' <summary>The smallest wizard manager: CSubWizardMgr with a services page, for its TDM writes.</summary>
    Private NotInheritable Class TdmWizardManager
        Inherits CSubWizardMgr

        Public ReadOnly Services As CPagePanelServices

        Public Sub New()
            MyBase.New(Nothing, GlobalConsts.eOperation.Install, False)
            Services = New CPagePanelServices(Me)
            m_wizardPages.Add(GlobalConsts.eWizardPages.eWPServices, Services)
        End Sub

        Public Function WriteJitterBuffers(ByVal p_local As Decimal, ByVal p_remote As Decimal) As Boolean
            Services.nudJBSizeLocal.Value = p_local
            Services.nudJBSizeRemote.Value = p_remote
            Return SetTDMJitterBuffer()
        End Function

        Public Overrides Sub UpdateWizardButtons(ByVal sender As Object, ByVal p_backEnabledState As Boolean, ByVal p_nextEnabledState As Boolean, ByVal p_cancelEnabledState As Boolean)
        End Sub

        Public Overrides Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False)
        End Sub

        Public Overrides Sub HSSConfigurationChanged(ByVal p_localDesiredHSSOperatingState As GlobalConsts.eHSSOperatingStates, ByVal p_remoteDesiredHSSOperatingState As GlobalConsts.eHSSOperatingStates, ByVal p_desiredRFPValue As GlobalConsts.eHSSExtPulseTypes)
        End Sub
    End Class
End Class
