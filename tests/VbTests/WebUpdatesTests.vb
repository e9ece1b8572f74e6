Imports System.Net
Imports BraveRo
Imports Microsoft.Win32
Imports SeltaVel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports Xunit

''' <summary>
''' Web updates on the 2000 link's main screen (SeltaVelLink2000): the update URL is the
''' product information file's (Files/info.dat, brand section), a page of this machine on port 8096.
''' </summary>
<Collection("SeltaVel link 2000")>
Public Class WebUpdatesTests
    Private ReadOnly m_link As SeltaVelLink2000

    Public Sub New(ByVal link As SeltaVelLink2000)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>
    ''' Update checking turned on in Preferences requests the page with the unit's product parameters
    ''' (after reading the unit's up time); the page's answer offers a newer manager, which the notice shows.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckRequestsThePageAndShowsTheNewerManager()
        Assert.True(m_link.WaitFor(Function() Link.LocalProductId.UrlAddress.StartsWith("http://127.0.0.1:8096/"), 60), "the product id event gave the update URL")
        ' The manager's registry key (the installer's on Windows), where Preferences keep CheckUpdates.
        Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath("")).Close()
        Using server As New HttpListener()
            server.Prefixes.Add("http://127.0.0.1:8096/")
            server.Start()
            Dim pending As IAsyncResult = server.BeginGetContext(Nothing, Nothing)
            Try
                Dim options As frmOptions = m_link.OpenFromMenu(Of frmOptions)(Function() m_link.Screen.mnuPreferences)
                m_link.Ui(Sub() options.chkEnableCheckUpdates.Checked = True)
                m_link.Post(Sub() options.btnApply.PerformClick())
                Assert.True(pending.AsyncWaitHandle.WaitOne(60000), "the update page was requested")
                Dim context As HttpListenerContext = server.EndGetContext(pending)
                Assert.Equal("/updates/connect", context.Request.Url.AbsolutePath)
                Assert.Equal(m_link.Unit.Get("winlink1000OduProductId"), context.Request.QueryString("ODUId"))
                Dim answer As Byte() = Text.Encoding.ASCII.GetBytes("LatestManager=9.9" & vbCrLf & "LatestManagerURL=http://127.0.0.1:8096/m" & vbCrLf & "LatestManagerNotify=yes" & vbCrLf)
                context.Response.OutputStream.Write(answer, 0, answer.Length)
                context.Response.Close()
                Assert.True(m_link.WaitFor(Function() Application.OpenForms.OfType(Of frmUpdates)().Any(Function(f) f.Visible AndAlso f.Controls("lblVersions").Text.Contains("9.9"))), "newer manager shown")
            Finally
                m_link.CloseDialogs()
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(GlobalMethods.GetRegistryPath(""), True)
                    key.DeleteValue("CheckUpdates", False)
                End Using
                CWebUpdates.AbortWebUpdates()
            End Try
        End Using
    End Sub
End Class

''' <summary>
''' Web updates already on (Preferences' CheckUpdates in the registry) when the link screen starts: the
''' update page is served on this machine's port 8096 from before the start.
''' </summary>
<Collection("SeltaVel link updates")>
Public Class WebUpdatesAtStartUpTests
    Private ReadOnly m_link As SeltaVelLinkUpdatesOn

    Public Sub New(ByVal link As SeltaVelLinkUpdatesOn)
        m_link = link
        link.UseServices()
    End Sub

    ''' <summary>The page's answer, requested at the screen's start, shows the newer-manager notice.</summary>
    <Fact>
    Public Sub StartUpCheckShowsTheNewerManager()
        Assert.True(m_link.WaitFor(Function() Application.OpenForms.OfType(Of frmUpdates)().Any(Function(f) f.Visible AndAlso f.Controls("lblVersions").Text.Contains("9.9")), 60),
                    "newer manager shown at start-up; pages requested: " & String.Join(", ", m_link.Requested))
        Assert.Contains("/updates/connect", m_link.Requested)
    End Sub
End Class

''' <summary>The older link's screen (SeltaVelLink), started with update checking on and the update page served.</summary>
Public NotInheritable Class SeltaVelLinkUpdatesOn
    Inherits SeltaVelLink

    Public Requested As List(Of String)
    Private m_server As HttpListener

    Protected Overrides Sub BeforeScreen()
        Requested = New List(Of String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(GlobalMethods.GetRegistryPath(""))
            key.SetValue("CheckUpdates", "Yes")
        End Using
        m_server = New HttpListener()
        m_server.Prefixes.Add("http://127.0.0.1:8096/")
        m_server.Start()
        m_server.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    ''' <summary>Answers each request with a page offering a newer manager.</summary>
    Private Sub Answer(ByVal pending As IAsyncResult)
        Try
            Dim context As HttpListenerContext = m_server.EndGetContext(pending)
            SyncLock Requested
                Requested.Add(context.Request.Url.AbsolutePath)
            End SyncLock
            Dim page As Byte() = Text.Encoding.ASCII.GetBytes("LatestManager=9.9" & vbCrLf & "LatestManagerURL=http://127.0.0.1:8096/m" & vbCrLf & "LatestManagerNotify=yes" & vbCrLf)
            context.Response.OutputStream.Write(page, 0, page.Length)
            context.Response.Close()
            m_server.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub Dispose()
        Try
            CloseDialogs()
            CWebUpdates.AbortWebUpdates()
            m_server.Close()
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(GlobalMethods.GetRegistryPath(""), True)
                key.DeleteValue("CheckUpdates", False)
            End Using
        Finally
            MyBase.Dispose()
        End Try
    End Sub
End Class

<CollectionDefinition("SeltaVel link updates")>
Public Class SeltaVelLinkUpdatesOnCollection
    Implements ICollectionFixture(Of SeltaVelLinkUpdatesOn)
End Class
