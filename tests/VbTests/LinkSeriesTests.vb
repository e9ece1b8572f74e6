Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports BraveRo
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit

''' <summary>
''' The link screen on both link series (issue 26): a 1000-series link (release 7.95, the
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
                                       save.FileName = file
                                       Member(Of Button)(save, "openSaveButton").PerformClick()
                                       Return True
                                   End Function))
        Assert.True(m_link.WaitFor(Function() IO.File.Exists(file), 90), String.Join(" | ", m_link.Messages))
        m_link.CloseDialogs()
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
        MyBase.New("odu2KIntegratedAntenna", "20", "97", "127.0.0.1")
    End Sub
End Class

<CollectionDefinition("SeltaVel link 2000")>
Public Class SeltaVelLink2000Collection
    Implements ICollectionFixture(Of SeltaVelLink2000)
End Class
