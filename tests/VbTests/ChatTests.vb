Imports System.Reflection
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxMVCControllers
Imports Xunit
Imports Xunit.Abstractions

''' <summary>
''' The 2000 link's chat (issue 27) under Mono and Xvfb, against the SNMP unit stand-in through 019's Link
''' (LinkFixture): the chat form opened as frmMDI's RunChat opens it, on 019's chat model.
''' </summary>
<Collection("Link")>
Public Class ChatTests
    Private ReadOnly m_link As LinkFixture
    Private ReadOnly m_out As ITestOutputHelper

    Public Sub New(ByVal link As LinkFixture, ByVal output As ITestOutputHelper)
        m_link = link
        m_out = output
        link.UseServices()
    End Sub

    ''' <summary>
    ''' The unit's line (its chat row 1) is shown in the form, and a line typed and sent is set on the unit.
    ''' 019 holds the chat model only for a unit whose agent reports the chat feature, which no agent version
    ''' of CSupportedFeatures2000 does; the test gives the manager the model such a unit would get, and the
    ''' local support of the chat rows (mask 262144) that a link brought up after a connection-off takes
    ''' from the unit's release mask.
    ''' </summary>
    <Fact>
    Public Sub ChatShowsTheUnitsLineAndSetsATypedLine()
        Assert.True(m_link.LinkUp, LinkFixture.LinkDownMessage)
        m_link.Unit.Set("winlink1000OduAdmChatOutputData.1", "100|7|peer|hello from the unit")
        m_link.Unit.Set("winlink1000OduAdmChatCurrentIndex", "1")
        Dim modelField As FieldInfo = GetType(CDeviceManagerBase).GetField("m_chatDataModel", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim model As New CChatDataModel()
        modelField.SetValue(Link.DeviceManager, model)
        Dim rows As Object = DirectCast(GetType(CDeviceManagerBase).GetField("m_OIDMappingTable", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Link.DeviceManager), IDictionary)(BLConsts.eObjFields.eFODUChatOutputData)
        Dim supportedLocal As PropertyInfo = GetType(AttributeWrapper).GetProperty("SupportedLocal", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim wasSupported As Object = supportedLocal.GetValue(rows)
        supportedLocal.SetValue(rows, True)
        Dim shown As String = Nothing
        Try
            Assert.True(LinkFixture.Eventually(Function() CInt(GetType(CChatDataModel).GetField("m_localCurrentIndex", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(model)) = 1), "019 read the unit's chat index")
            UiScript.RunOnUiThread(
                Sub()
                    Using script As New UiScript()
                        Dim chat As New frmChat()
                        chat.SetController(New CChatDataController(Link.DeviceManager.ChatDataModel, chat))
                        script.Add(Function()
                                       shown = Field(Of TextBox)(chat, "txtConversation").Text
                                       Return shown.Contains("hello from the unit")
                                   End Function)
                        script.Do(Sub()
                                      Field(Of TextBox)(chat, "txtMessage").Text = "hello from the manager"
                                      Field(Of Button)(chat, "btnSend").PerformClick()
                                  End Sub)
                        script.Add(Function() m_link.Unit.Get("winlink1000OduAdmChatInputData").EndsWith("|hello from the manager"))
                        script.Do(Sub() chat.Close())
                        script.TimeoutMs = 30000
                        script.Start()
                        Application.Run(chat)
                        If script.StepError IsNot Nothing Then m_out.WriteLine(script.StepError.ToString())
                    End Using
                End Sub, 60000)
        Finally
            modelField.SetValue(Link.DeviceManager, Nothing)
            supportedLocal.SetValue(rows, wasSupported)
        End Try
        Assert.Contains("hello from the unit", shown)
        Assert.EndsWith("|hello from the manager", m_link.Unit.Get("winlink1000OduAdmChatInputData"))
    End Sub

    Private Shared Function Field(Of T)(ByVal form As Object, ByVal name As String) As T
        Return DirectCast(form.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function
End Class
