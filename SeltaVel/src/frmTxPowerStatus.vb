' Shows, for each available rate, the rate value at the current channel bandwidth beside the
' maximum transmit power for that rate, and flags rates whose maximum is below the desired power.
' The parameterized constructor stores the ODU reflection object and the desired power, then fills
' the list once. The list is not refreshed afterwards. Errors are logged and swallowed, so a
' failed build can leave the list empty or partly filled while the form still opens.
Imports WmuxCommonCS
Imports System.ComponentModel
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports BraveRo

Public Class frmTxPowerStatus

#Region "Members"
    Private m_ODUReflectorObjRef As CODUReflectionObj
    ''' <summary>
    ''' Each rate's maximum is compared with this value. A rate is flagged only when its maximum is
    ''' strictly smaller.
    ''' </summary>
    Private m_desiredTxPowerValue As Integer
    ''' <summary>
    ''' Green marks a maximum at or above the desired power. Red, plus the asterisk, marks one below
    ''' it.
    ''' </summary>
    Private MAX_TX_POWER_VALID As Color = Color.Green
    Private MAX_TX_POWER_EXCEEDS As Color = Color.Red
    Private ASTERISK_STR As String = "*"
#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Call UIMethods.ApplyCultureToForm(Me)
    End Sub

    ''' <summary>
    ''' Me.New runs InitializeComponent first, so lstMaxTxPowerValues exists before
    ''' buildMaxTxPowerList fills it.
    ''' </summary>
    Public Sub New(ByRef p_ODUReflectorObjRef As CODUReflectionObj, ByVal p_desiredTxPowerValue As Integer)
        Me.New()
        Try
            m_ODUReflectorObjRef = p_ODUReflectorObjRef
            m_desiredTxPowerValue = p_desiredTxPowerValue
            buildMaxTxPowerList()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region


#Region "Methods and Functions"
    ''' <summary>
    ''' Returns True when the reflection object and a non-empty MaxTxPowerValues are present, even
    ''' if no rate turns out to be available. Otherwise, or on an exception, it returns False.
    ''' </summary>
    Private Function buildMaxTxPowerList() As Boolean
        Try
            Dim maxTxPowerValue As Integer
            Dim result As Boolean = False
            Dim maxTxPowerItem As ListViewItem
            Dim maxTxPowerSubItem As ListViewItem.ListViewSubItem
            Dim rateValue As Double
            Dim i As Integer

            If m_ODUReflectorObjRef IsNot Nothing Then
                If Not m_ODUReflectorObjRef.MaxTxPowerValues Is Nothing AndAlso m_ODUReflectorObjRef.MaxTxPowerValues.Count > 0 Then
                    ' EndUpdate sits in the Finally so the list view resumes drawing even if the
                    ' loop throws.
                    lstMaxTxPowerValues.BeginUpdate()
                    Try
                    lstMaxTxPowerValues.Items.Clear()

                    'for each rate in the list up to MaximumRateIndex
                    For i = LinkManager.MinRateIndex + 1 To LinkManager.MaxRateIndex

                        ' The loop starts one above MinRateIndex, so that index is never listed.
                        ' MaxTxPowerValues is indexed directly by rate index, so it must hold
                        ' entries up to MaxRateIndex.
                        If IsRateAvailable(i) Then
                            maxTxPowerValue = m_ODUReflectorObjRef.MaxTxPowerValues.Item(i)

                            'create an item
                            maxTxPowerItem = New ListViewItem
                            ' Without this, the subitems' own ForeColor would be ignored and the
                            ' red/green flag would not show.
                            maxTxPowerItem.UseItemStyleForSubItems = False 'none shall be of the same color.
                            ' The first column stays blank. The rate and the power go into the
                            ' following subitems.
                            maxTxPowerItem.Text = System.String.Empty
                            maxTxPowerItem.BackColor = SystemColors.Control

                            'add the rate value
                            maxTxPowerSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            ' The displayed rate depends on both the index and the current channel
                            ' bandwidth.
                            rateValue = CCBWRateWrapper.GetRateValueByIndex(m_ODUReflectorObjRef.CurrentChannelBandwidthValue, i)
                            maxTxPowerSubItem.Text = rateValue.ToString
                            maxTxPowerSubItem.BackColor = SystemColors.Control
                            maxTxPowerSubItem = maxTxPowerItem.SubItems.Add(maxTxPowerSubItem)

                            'add the max tx power value
                            maxTxPowerSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem
                            maxTxPowerSubItem.Text = maxTxPowerValue.ToString
                            maxTxPowerSubItem.BackColor = SystemColors.Control
                            ' Example with a desired power of 20: a maximum of 18 shows as red
                            ' "18*", and a maximum of 20 shows as green "20".
                            If maxTxPowerValue < m_desiredTxPowerValue Then
                                maxTxPowerSubItem.ForeColor = MAX_TX_POWER_EXCEEDS
                                maxTxPowerSubItem.Text &= ASTERISK_STR
                            Else
                                maxTxPowerSubItem.ForeColor = MAX_TX_POWER_VALID
                            End If
                            maxTxPowerSubItem = maxTxPowerItem.SubItems.Add(maxTxPowerSubItem)

                            'add this item to the list
                            maxTxPowerItem = Me.lstMaxTxPowerValues.Items.Add(maxTxPowerItem)
                        End If
                    Next

                    'update the listview
                    lstMaxTxPowerValues.Sort()
                    Finally
                        lstMaxTxPowerValues.EndUpdate()
                    End Try

                    result = True
                End If
            End If
            Return result
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Searches AvailableRates linearly, and the first entry with a matching RateIndex decides. An
    ''' index with no entry, or a missing list, counts as unavailable.
    ''' </summary>
    Private Function IsRateAvailable(ByVal p_rateIndex As Integer) As Boolean
        Try
            Dim result As Boolean = False
            If m_ODUReflectorObjRef IsNot Nothing Then
                If Not m_ODUReflectorObjRef.AvailableRates Is Nothing Then
                    Dim lCCBWRateWrapper As CCBWRateWrapper
                    For ci As Integer = 0 To m_ODUReflectorObjRef.AvailableRates.Count - 1
                        lCCBWRateWrapper = m_ODUReflectorObjRef.AvailableRates(ci)
                        If lCCBWRateWrapper.RateIndex = p_rateIndex Then
                            result = lCCBWRateWrapper.IsAvailable
                            Exit For
                        End If
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
#End Region


#Region "Event Handlers"

    ''' <summary>
    ''' Closing only dismisses the dialog. No state is written back.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

End Class
