Imports System.Reflection
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit

''' <summary>
''' The older (1000-series) link on frmMDI: its installation states and quick install, against
''' the unit stand-in (SeltaVelLink).
''' </summary>
<Collection("SeltaVel link")>
Public Class OlderLineTests
    Private ReadOnly m_link As SeltaVelLink

    Public Sub New(ByVal link As SeltaVelLink)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>
    ''' The unit in TrunkConfigured reaches the link as that state (LinkWiz's installation
    ''' condition); in installation mode frmMDI offers quick Active, and the button sets the unit's
    ''' service mode to Active.
    ''' </summary>
    <Fact>
    Public Sub TrunkConfiguredReachesTheWizardAndQuickInstallSwitchesToActive()
        Try
            m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.TrunkConfigured).ToString())
            Assert.True(m_link.WaitFor(Function() Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.TrunkConfigured), "the link took TrunkConfigured")

            m_link.Unit.Set("winlink1000OduSrvMode", "1")
            m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.InstallMode).ToString())
            Assert.True(m_link.WaitFor(Function() m_link.Screen.QuickInstall.Text = GlobalResource.frmMDITxt_mnuBtnQuickActive), "quick install offers Active")
            m_link.Messages.Clear()
            m_link.Post(Sub()
                            Dim toolbar As ToolBar = DirectCast(m_link.Screen.Controls.Find("MainToolb", True)(0), ToolBar)
                            GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(toolbar, {New ToolBarButtonClickEventArgs(m_link.Screen.QuickInstall)})
                        End Sub)
            ' Its question (025's MessageBoxEx) is answered OK.
            Assert.True(m_link.WaitFor(Function()
                                           Dim question As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxExForm" AndAlso f.Visible)
                                           If question IsNot Nothing Then DirectCast(question.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                           Return question IsNot Nothing
                                       End Function), "quick install asks")
            Assert.True(m_link.WaitFor(Function() m_link.Unit.Get("winlink1000OduSrvMode") = "2"), String.Join(" | ", m_link.Messages))
        Finally
            m_link.Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
        End Try
    End Sub
End Class

''' <summary>
''' The older line's wizard on a link with one master and one slave whose unit is in TrunkConfigured from the
''' login on.
''' </summary>
<Collection("SeltaVel link in TrunkConfigured")>
Public Class OlderLineInstallationTests
    Private ReadOnly m_link As SeltaVelLinkTrunkConfigured

    Public Sub New(ByVal link As SeltaVelLinkTrunkConfigured)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>
    ''' Install on the link screen opens the older line's wizard (LinkWiz), whose DFS page lists the
    ''' unit's channels, and which Next walks page by page (system, DFS, ...) to Done.
    ''' </summary>
    <Fact>
    Public Sub InstallationWizardWalksToDone()
        Dim walk As New WizardWalk()
        Dim wizard As WmuxWizard.LinkWiz = Nothing
        Dim dfsChannels As String = Nothing
        Try
            Assert.True(m_link.WaitFor(Function() Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.TrunkConfigured AndAlso m_link.Screen.mnuInstall.Enabled), "the link took TrunkConfigured")
            m_link.Post(Sub() m_link.Screen.mnuInstall.PerformClick())
            Assert.True(m_link.WaitFor(Function()
                                           wizard = Application.OpenForms.OfType(Of WmuxWizard.LinkWiz)().FirstOrDefault(Function(f) f.Visible)
                                           Return wizard IsNot Nothing
                                       End Function), "the wizard opened")
            ' Next (Done on the last page) until the wizard closes.
            m_link.WaitFor(Function()
                               If Not wizard.Visible Then Return True
                               If wizard.WizardControl.CurrentPage Is wizard.wpDFSChannels Then dfsChannels = String.Join(" ", wizard.lstAvailableChannels.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                               walk.NextOnce(wizard.WizardControl, AddressOf m_link.Post)
                               Return False
                           End Function, 150)
            Assert.False(m_link.Ui(Function() wizard.Visible), "Done closed the wizard; pages: " & String.Join(", ", walk.Pages) & "; messages: " & String.Join(" | ", m_link.Messages))
            ' The DFS page lists the unit's three channels (5.740 GHz on, 5 MHz apart).
            Assert.Equal("5.740 5.745 5.750", dfsChannels)
        Finally
            m_link.CloseDialogs()
        End Try
    End Sub
End Class

''' <summary>The older line's link whose unit, master with its far end slave, is in TrunkConfigured from the login on.</summary>
Public NotInheritable Class SeltaVelLinkTrunkConfigured
    Inherits SeltaVelLink

    Public Sub New()
        MyBase.New(True, {"winlink1000OduAirSesState=" & CInt(GlobalConsts.eLinkStatus.TrunkConfigured)})
    End Sub
End Class

<CollectionDefinition("SeltaVel link in TrunkConfigured")>
Public Class SeltaVelLinkTrunkConfiguredCollection
    Implements ICollectionFixture(Of SeltaVelLinkTrunkConfigured)
End Class
