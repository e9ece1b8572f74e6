' Provides a dialog for viewing and editing a site's antenna gain and feeder loss, for either the
' local or the remote end of the link. The constructor binds the form to the matching site
' reflector and loads the editor control. The OK handler asks for confirmation only when something
' has changed. It then calls setAntennaGainParams, which writes the edited values to the reflector
' and commits them with setObjData.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo


Public Class frmAntennaGain

#Region " Controls "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If m_AntennaGain.IsDirty Then
                ' Answering No leaves the dialog open with the edits still pending. Answering Yes
                ' attempts the write.
                If MessageBox.Show(GlobalResource.antennaMsgAntennaChangeConfirmation, _
                                            GlobalConsts.SeltaVelName, _
                                            MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    If setAntennaGainParams() Then
                        Me.DialogResult = Windows.Forms.DialogResult.Yes
                        Me.Close()
                    Else
                        ' After this message, control falls through to the Close below, so the
                        ' dialog closes without a Yes result.
                        MessageBox.Show(GlobalResource.frmAntennaGainMsg_SetFailed)
                    End If

                Else
                    Exit Sub
                End If

            End If
            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region " Methods "

    Private Const MAX_SITE_NAME_LENGTH As Integer = 15
    Private m_ODUReflectionObjRef As CODUReflectionObj
    Private m_community As GlobalConsts.eCommunityType

    Public Sub New(ByVal p_community As GlobalConsts.eCommunityType, ByVal p_readOnlyMode As Boolean, _
                   ByVal p_SiteName As String)
        InitializeComponent()
        UIMethods.ApplyCultureToForm(Me)

        'Set pointer to ODU
        Me.m_community = p_community
        ' Any community other than Local selects the remote site's reflector.
        If p_community = GlobalConsts.eCommunityType.Local Then
            Me.m_ODUReflectionObjRef = Link.LocalSiteReflector
        Else
            Me.m_ODUReflectionObjRef = Link.RemoteSiteReflector
        End If

        'Initialize screen data
        Me.m_AntennaGain.updateInitial()
        Me.m_AntennaGain.ReadOnlyMode = p_readOnlyMode

        ' Long names are cut to 15 characters and given an ellipsis, so an 18-character name shows
        ' as its first 15 characters plus "...". Nothing or an empty name leaves the title
        ' unchanged.
        If Not p_SiteName Is Nothing AndAlso p_SiteName.Length > MAX_SITE_NAME_LENGTH Then
            p_SiteName = p_SiteName.Substring(0, MAX_SITE_NAME_LENGTH)
            p_SiteName = p_SiteName + "..."
        End If

        Me.Text = Me.Text & p_SiteName

        'Show screen data
        Me.m_AntennaGain.InitData(Me.m_community, True, True)

    End Sub

    Public Sub New(ByVal p_community As GlobalConsts.eCommunityType, ByVal p_readOnlyMode As Boolean)
        ' Passes an empty site name, so the title stays as designed.
        Me.New(p_community, p_readOnlyMode, String.Empty)

    End Sub

    ''' <summary>
    ''' Returns True only when setObjData reports success. An unchanged editor, a False from
    ''' setObjData, or any exception gives False.
    ''' </summary>
    Private Function setAntennaGainParams() As Boolean
        Try
            Dim isChanged As Boolean = False

            If Me.m_AntennaGain.IsDirtyAntennaGain Then
                ' Values are stored in tenths, so the text "17.5" becomes 175.
                Me.m_ODUReflectionObjRef.AntennaGain = CInt(CDbl(Me.m_AntennaGain.AntennaGainValue) * 10)
            End If
            If Me.m_AntennaGain.IsDirtyFeederLoss Then
                Me.m_ODUReflectionObjRef.FeederLoss = CInt(CDbl(Me.m_AntennaGain.FeederLossValue) * 10)
            End If
            ' Every save attempt marks the antenna gain as accepted, even when only the feeder
            ' loss changed.
            If Me.m_ODUReflectionObjRef.IsAntennaGainAccepted = False Then
                Me.m_ODUReflectionObjRef.IsAntennaGainAccepted = True
            End If

            If Me.m_AntennaGain.IsDirty Then
                isChanged = m_ODUReflectionObjRef.setObjData()
            End If

            ' The editor's baseline is refreshed only after a successful commit, so the edits stay
            ' dirty after a failed write.
            If isChanged Then
                Me.m_AntennaGain.updateInitial()
            End If
            Return isChanged

        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

End Class
