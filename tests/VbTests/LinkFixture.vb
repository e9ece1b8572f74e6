Imports System.IO
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Threading
Imports Caliburn.Micro
Imports LogoFX.Async
Imports SnmpUnit
Imports WmuxBusinessLogic
Imports WmuxBusinessLogicCS.Utilites
Imports WmuxCommonCS
Imports WmuxDALIntefaces
Imports WmuxDALIntefaces.DebugTools
Imports Xunit

''' <summary>
''' A point-to-point link of the 2000 series as the program holds it after a login: the SNMP unit
''' stand-in (stubs/SnmpUnit, in-process on a free UDP port of 127.0.0.1), and 019's controller
''' started and logged in to it as 004 does, which builds the Link on 012's adapter; its link
''' manager then works. The services that the program's bootstrapper registers are given to
''' Caliburn's IoC. One link for the collection: Link is process-wide.
''' </summary>
Public NotInheritable Class LinkFixture
    Implements IDisposable

    Public Const LinkDownMessage As String = "the link to the unit is up (019's Link on the SNMP unit stand-in)"

    Public ReadOnly Unit As UnitAgent
    Public ReadOnly Settings As IRuntimeSettings
    Public ReadOnly Controller As CBLController
    Public ReadOnly Log As New List(Of String)
    Public StartError As String
    Public LoginError As String
    Private ReadOnly m_services As New Dictionary(Of Type, Object)
    Private m_linkUp As Boolean?

    ''' <summary>
    ''' The unit is the link's master (its far end the slave), offers Ethernet and has an IDU (IDU_MC_2) with its revisions.
    ''' The link reads the new roles first: it takes Ethernet and the IDU from the master's readings alone, compared with
    ''' that site's last ones, and the link status from the master's basic data.
    ''' </summary>
    Public Shared Sub SetMasterWithIdu(ByVal unit As UnitAgent)
        unit.Set("winlink1000OduAirMstrSlv", "1")
        unit.SetRemote("winlink1000OduAirMstrSlv", "2")
        Eventually(Function() Link.MasterSiteReflector Is Link.LocalSiteReflector)
        unit.Set("winlink1000IduSrvEthAvailable", "2")
        unit.Set("winlink1000IduAdmProductType", "IDU_MC_2")
        unit.Set("winlink1000IduAdmHwRev", "1")
        unit.Set("winlink1000IduAdmSwRev", "2.1")
    End Sub

    ''' <summary>
    ''' The unit as the collection's other tests expect it again: a slave ODU without IDU, its far end the master. Ethernet
    ''' and the IDU go while the unit is still the master, so that the link reads them gone on this side too.
    ''' </summary>
    Public Shared Sub UnsetMasterWithIdu(ByVal unit As UnitAgent)
        For Each name As String In {"winlink1000IduSrvEthAvailable", "winlink1000IduAdmProductType"}
            unit.Set(name, "0")
        Next
        Eventually(Function() Not Link.LinkManager.EthernetAvailable)
        unit.Set("winlink1000OduAirMstrSlv", "0")
        unit.SetRemote("winlink1000OduAirMstrSlv", "1")
        Eventually(Function() Link.MasterSiteReflector Is Link.RemoteSiteReflector)
    End Sub

    Public Sub New()
        WpfTypesForMono.Offer()
        Trace.Listeners.Add(New LogListener(Log))
        Unit = New UnitAgent(New UnitOptions With {
            .Port = 0,
            .MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
            .Product = "odu2KIntegratedAntenna",
            .Rows = 3,
            .Verbose = Environment.GetEnvironmentVariable("UNIT_VERBOSE") IsNot Nothing})
        ' The unit is the link's slave; its far end (the same stand-in under the remote community) the master, as a link has one.
        Unit.SetRemote("winlink1000OduAirMstrSlv", "1")
        Unit.Set("winlink1000OduAdmSnmpAgentVersion", "20")
        Unit.Set("winlink1000OduAdmSnmpAgentMinorVersion", "97")
        Unit.Set("winlink1000OduAirSesState", CInt(GlobalConsts.eLinkStatus.eRadioActive).ToString())
        Unit.Set("winlink1000OduAirRxPower", "-55")
        Unit.Set("sysLocation", "Site A")
        ' The unit's own address and link ID (documentation range; never contacted), which the configuration dialog's Apply checks.
        Unit.Set("winlink1000OduAdmAddres", "192.0.2.20")
        Unit.Set("winlink1000OduAdmMask", "255.255.255.0")
        Unit.Set("winlink1000OduAdmGateway", "192.0.2.1")
        Unit.Set("winlink1000OduAirSSID", "LINK2027")
        ' Its channel table (three channels from 5.740 GHz, all operating, available and default), on the second of which it works.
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
        ' Read once at the login: the unit's MAC address, its highest MIR (the QoS dialog's MIR presets up to it) and its two
        ' sub-bands (the band dialog's list).
        Unit.Set("ifPhysAddress.1", "0x0020A6123456")
        Unit.Set("winlink1000OduAirInternalMaxRate", "20000")
        Unit.Set("winlink1000OduAirComboNumberOfSubBands", "2")
        Unit.Set("winlink1000OduAirComboSwitchSubBand", "1")
        ' Its bandwidths, by the codes of 019's 2000 state table (1 not offered, 2 without ACS, 3 with ACS):
        ' 5 MHz not offered, 10 MHz, and 20 MHz (the current one).
        Unit.Set("winlink1000OduAirCurrentRateCBW", "20000")
        For index As Integer = 1 To 3
            Unit.Set("winlink1000OduAirChannelBWAvail." & index, index.ToString())
        Next
        ' The channels each offered bandwidth admits (one flag a channel): all three.
        Unit.Set("winlink1000OduAirChannelsAdminState.2", "111")
        Unit.Set("winlink1000OduAirChannelsAdminState.3", "111")
        ' Its radio frame pattern (A) and which bandwidths each pattern allows at the link's distance (5 patterns x 6 bandwidths, all).
        Unit.Set("winlink1000OduAirHssExtPulseType", "2")
        Unit.Set("winlink1000OduAirDistStr", New String("1"c, 30))
        ' The HSS RFP table (40 states) of the configuration dialog's HSS page.
        Unit.Set("winlink1000OduAirHssRfpStr", String.Join(",", Enumerable.Repeat("1", 40)))
        ' Its IDU's jitter buffers range from 2 to 16 ms (in tenths, read once when the IDU shows).
        Unit.Set("winlink1000IduTdmJitterBufferMinSize", "20")
        Unit.Set("winlink1000IduTdmJitterBufferMaxSize", "160")
        ' Ring protection supported (read once at the login): the wizard's services page offers its ring dialog.
        Unit.Set("winlink1000OduSrvRingTopologySupported", "2")
        For band As Integer = 0 To 1
            Unit.Set("winlink1000OduAirComboSubBandId." & band, (band + 1).ToString())
            Unit.Set("winlink1000OduAirComboFrequencyBandId." & band, (band + 1).ToString())
            Unit.Set("winlink1000OduAirComboSubBandDescription." & band, "Band " & (band + 1))
            Unit.Set("winlink1000OduAirComboSubBandInstallFreq." & band, (5800 - 400 * band).ToString())
            Unit.Set("winlink1000OduAirComboSubBandAdminState." & band, "1")
            Unit.Set("winlink1000OduAirComboSubBandInstallationAllowed." & band, "1")
        Next
        Unit.Start()

        Settings = FakeOf.Create(Of IRuntimeSettings)()
        Dim values As Dictionary(Of String, Object) = FakeOf.Get(Settings).Values
        values("RecentIpAddresses") = New List(Of String) From {"127.0.0.1"}
        values("MonitorInterval") = 2000
        values("Timeout") = 2000
        values("LoginSnmpVersion") = GlobalConsts.SnmpMode.V2
        m_services(GetType(IRuntimeSettings)) = Settings
        m_services(GetType(ISwuSettings)) = Settings

        ' InitApplication reads the product information from Application.StartupPath\Files\info.dat;
        ' under the test host that folder is the host's own.
        Dim files As String = Path.Combine(Application.StartupPath, "Files")
        Directory.CreateDirectory(files)
        If Not File.Exists(Path.Combine(files, "info.dat")) Then
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"))
        End If

        Controller = New CBLController()
        m_services(GetType(IDataAccess)) = Controller
        m_services(GetType(IServiceLocator)) = New ServiceLocator()
        m_services(GetType(IDebugHsuMultiplier)) = New DebugHsuMultiplier()
        UseServices()

        ' The program's start and login (004), which build 019's Link on 012's adapter.
        Dim started As New ManualResetEvent(False)
        Controller.InitApplication(New String() {"RENRELORManager.exe"},
                                   Sub(e As AsyncResponceEventArgs(Of IPreLoginResult))
                                       StartError = If(e.Error Is Nothing, Nothing, e.Error.Description)
                                       started.Set()
                                   End Sub)
        started.WaitOne(10000)
        Dim loggedIn As New ManualResetEvent(False)
        Controller.Login(New LoginParams With {
                             .IpAddress = "127.0.0.1",
                             .OduEndPointPort = Unit.Port,
                             .ReadOnlyCommunity = "public",
                             .ReadWriteCommunity = "private",
                             .UserType = GlobalConsts.eUserType.OPERATOR,
                             .LoginSnmpVersion = GlobalConsts.SnmpMode.V2},
                         True,
                         Sub(e As AsyncResponceEventArgs(Of ILoginResult))
                             LoginError = If(e.Error Is Nothing, Nothing, If(e.Error.Description, "error"))
                             loggedIn.Set()
                         End Sub)
        If Not loggedIn.WaitOne(30000) Then LoginError = "no login answer"
        If LoginError Is Nothing AndAlso Link.DeviceManager IsNot Nothing Then
            Link.DeviceManager.StartWork()
        End If
    End Sub

    ''' <summary>The adapter the login built (frmMDI hands it to the wizard managers).</summary>
    Public ReadOnly Property Adapter() As ICommunicationAdapter
        Get
            Return Link.BLCLAdapter
        End Get
    End Property

    ''' <summary>Whether the link came up: the login built the Link and it read the unit's basic data.</summary>
    Public ReadOnly Property LinkUp() As Boolean
        Get
            If Not m_linkUp.HasValue Then
                m_linkUp = LoginError Is Nothing AndAlso Link.DeviceManager IsNot Nothing AndAlso
                    Eventually(Function() Link.BasicDataObj IsNot Nothing AndAlso Link.LocalSiteReflector.Name = "Site A" AndAlso LinkOn())
            End If
            Return m_linkUp.Value
        End Get
    End Property

    ' The manager's state machine has turned the link on (LinkOn or one of its service substates).
    Private Shared Function LinkOn() As Boolean
        Dim state As CBLStateMachine.StateID = CType(DirectCast(Link.DeviceManager, CDeviceManagerBase).BLStateMachine.CurrentStateID, CBLStateMachine.StateID)
        Return state = CBLStateMachine.StateID.SIDLinkOn OrElse state = CBLStateMachine.StateID.SIDNoServices OrElse
            state = CBLStateMachine.StateID.SIDEthernetOn OrElse state = CBLStateMachine.StateID.SIDTDMOn OrElse state = CBLStateMachine.StateID.SIDInstallOn
    End Function

    Public Sub UseServices()
        IoC.GetInstance = Function(type As Type, key As String)
                              Dim service As Object = Nothing
                              m_services.TryGetValue(type, service)
                              Return service
                          End Function
    End Sub

    ''' <summary>Polls a condition for up to 20 seconds.</summary>
    Public Shared Function Eventually(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 0 To 100
            Try
                If condition() Then Return True
            Catch ex As NullReferenceException
            End Try
            Thread.Sleep(200)
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Controller.Logout()
        Catch ex As Exception
        End Try
        Unit.Dispose()
    End Sub

    ''' <summary>Keeps what the code traces (ErrorLogger writes every caught exception there).</summary>
    Private NotInheritable Class LogListener
        Inherits TraceListener

        Private ReadOnly m_log As List(Of String)

        Public Sub New(ByVal log As List(Of String))
            m_log = log
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            WriteLine(message)
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
            SyncLock m_log
                m_log.Add(message)
            End SyncLock
            If Environment.GetEnvironmentVariable("WIZARD_TRACE") IsNot Nothing Then
                Console.Error.WriteLine(message)
            End If
        End Sub
    End Class
End Class

<CollectionDefinition("Link")>
Public Class LinkCollection
    Implements ICollectionFixture(Of LinkFixture)
End Class

''' <summary>The program's service locator (004's), for the one service the data layer asks of it.</summary>
Friend NotInheritable Class ServiceLocator
    Implements IServiceLocator

    Private ReadOnly m_administration As New AppAdministrationService()

    Public Function ServiceFactory(Of T As {Class, IServiceFactory})() As T Implements IServiceLocator.ServiceFactory
        Return TryCast(m_administration, T)
    End Function
End Class

''' <summary>
''' Settings stand-in: a property keeps what is set, an unset one reads as its type's default.
''' (IRuntimeSettings names WPF types, so no class of this process can implement it under Mono.)
''' </summary>
Public NotInheritable Class FakeOf
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private ReadOnly m_type As Type
    Public ReadOnly Values As New Dictionary(Of String, Object)
    Private ReadOnly m_events As New Dictionary(Of String, [Delegate])
    Private m_typeName As String

    Private Sub New(ByVal type As Type)
        MyBase.New(type)
        m_type = type
    End Sub

    Public Shared Function Create(Of T As Class)() As T
        Return DirectCast(New FakeOf(GetType(T)).GetTransparentProxy(), T)
    End Function

    Public Shared Shadows Function [Get](ByVal proxy As Object) As FakeOf
        Return DirectCast(RemotingServices.GetRealProxy(proxy), FakeOf)
    End Function

    Public Property TypeName() As String Implements IRemotingTypeInfo.TypeName
        Get
            Return m_typeName
        End Get
        Set(ByVal value As String)
            m_typeName = value
        End Set
    End Property

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType.IsAssignableFrom(m_type)
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim callMessage As IMethodCallMessage = DirectCast(msg, IMethodCallMessage)
        Dim method As MethodInfo = DirectCast(callMessage.MethodBase, MethodInfo)
        Dim name As String = method.Name
        Dim result As Object = Nothing
        SyncLock Values
            If name = "Equals" Then
                result = ReferenceEquals(GetTransparentProxy(), callMessage.Args(0))
            ElseIf name = "GetHashCode" Then
                result = GetHashCode()
            ElseIf name.StartsWith("set_") AndAlso callMessage.ArgCount = 1 Then
                Values(name.Substring(4)) = callMessage.Args(0)
            ElseIf name.StartsWith("get_") AndAlso callMessage.ArgCount = 0 Then
                Values.TryGetValue(name.Substring(4), result)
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
        Return New ReturnMessage(result, Nothing, 0, callMessage.LogicalCallContext, callMessage)
    End Function
End Class
