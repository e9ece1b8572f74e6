' Shows an alert dialog with a message, a note and, optionally, two radio-button choices, and
' records how the user closed it. The constructor fills the texts, shows or hides the choices and
' sets the icon. Afterwards the caller reads AlertResult and OptionNumber. Only the OK and Cancel
' handlers change the stored results. Exceptions are logged, not rethrown.
Imports WmuxCommonCS

Public Class frmCBWAlert
#Region "members"
    ''' <summary>
    ''' Starts as Cancel, so closing the form any way other than btnOK reports Cancel.
    ''' </summary>
    Private m_alertResult As DialogResult = DialogResult.Cancel
    ''' <summary>
    ''' Only btnOK_Click changes this, so after Cancel it still reads eONFirst.
    ''' </summary>
    Private m_selectedOption As eOptionNumber = eOptionNumber.eONFirst
#End Region
#Region "enums"
    Enum eOptionNumber
        eONNone = -1
        eONFirst = 1
        eONSecond = 2
    End Enum
#End Region
#Region "constructors"
    Public Sub New(ByVal p_message As String, ByVal p_noteMessage As String, _
    ByVal p_formText As String, ByVal p_needSelectOptions As Boolean)
        MyBase.New()

        '-- This Call is required by the Windows Form Designer --
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Try
            BraveRo.UIMethods.ApplyCultureToForm(Me)

            Me.Size = New Size(400, 272)
            Me.Text = p_formText
            Me.lblMessage.Text = p_message
            Me.lblNoteMessage.Text = p_noteMessage
            Me.rbtnFirstChoice.Visible = p_needSelectOptions
            Me.rbtnSecondChoice.Visible = p_needSelectOptions
            ' With options hidden, the first radio is left unchecked, so OK gives eONSecond or
            ' eONNone depending on the second radio's state.
            Me.rbtnFirstChoice.Checked = p_needSelectOptions
            If p_needSelectOptions Then
                Me.rbtnFirstChoice.Text = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD_FIRST_OPTION
                Me.rbtnSecondChoice.Text = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD_SECOND_OPTION

            End If
            ' The system icon is scaled to 32x32 and copied to a bitmap, so the Icon can be
            ' disposed right after.
            Using exclamationIcon As New Icon(SystemIcons.Exclamation, New Size(32, 32))
                Me.pbxIcon.Image = exclamationIcon.ToBitmap
            End Using
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
#Region "properties"
    Public ReadOnly Property AlertResult() As DialogResult
        Get
            Return m_alertResult
        End Get
    End Property
    ''' <summary>
    ''' Reflects the user's choice only when AlertResult is OK.
    ''' </summary>
    Public ReadOnly Property OptionNumber() As eOptionNumber
        Get
            Return m_selectedOption
        End Get
    End Property
#End Region
#Region "event handlers"
#Region "form"

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Try
            Me.m_alertResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Try
            Me.m_alertResult = DialogResult.OK

            ' The first radio is tested before the second; eONNone comes only when neither radio
            ' is checked.
            If Me.rbtnFirstChoice.Checked Then
                Me.m_selectedOption = eOptionNumber.eONFirst
            ElseIf Me.rbtnSecondChoice.Checked Then
                Me.m_selectedOption = eOptionNumber.eONSecond
            Else
                Me.m_selectedOption = eOptionNumber.eONNone
            End If

            Me.Close()
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
#End Region
End Class
