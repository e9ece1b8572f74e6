' Provides a dialog where the user chooses which channels are active by checking items in a list.
' The caller supplies prepared ListViewItems whose Tag holds a CChannelData, and the constructor
' adds them as given. Check All and Uncheck All set every item at once, and OK will not close the
' dialog while no item is checked. AvailableChannelsListIsDirty and AvailableChannels expose the
' result to the opener.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo

Public Class frmAvailableChannels

    Public Sub New(ByVal p_channels As ArrayList)
        InitializeComponent()
        UIMethods.ApplyCultureToForm(Me)

        BuildAvailableChannelsList(p_channels)
    End Sub

    ''' <summary>
    ''' Adds each non-null item in order and counts the checked ones. For example, A (checked),
    ''' Nothing and B (unchecked) add A and B and return 1. A null or empty list returns 0, and so
    ''' does a logged exception, because 0 is the Function's default value.
    ''' </summary>
    Private Function BuildAvailableChannelsList(ByVal p_channels As ArrayList) As Integer

        Try

            Dim channel As ListViewItem
            Dim channelsInList As Integer = 0

            If Not p_channels Is Nothing AndAlso p_channels.Count > 0 Then

                For i As Integer = 0 To p_channels.Count - 1
                    ' An element that is not a ListViewItem throws here, and the items added
                    ' before it stay in the list.
                    channel = CType(p_channels(i), ListViewItem)

                    If Not channel Is Nothing Then

                        If channel.Checked Then
                            channelsInList += 1
                        End If

                        Me.lstAvailableChannels.Items.Add(channel)
                    End If
                Next

                Me.lstAvailableChannels.RefreshList()
            End If

            Return channelsInList

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Setting DialogResult back to None keeps the modal dialog open so that a channel can
            ' be checked.
            If Me.lstAvailableChannels.CheckedItems.Count < 1 Then
                MessageBox.Show(GlobalConsts.WmuxOneChannelWarning, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAll.Click

        Try
            If Not Me.lstAvailableChannels Is Nothing AndAlso _
               Not Me.lstAvailableChannels.Items Is Nothing AndAlso _
               Me.lstAvailableChannels.Items.Count > 0 Then

                For Each channel As ListViewItem In Me.lstAvailableChannels.Items
                    channel.Checked = True
                Next

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub btnUncheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUncheckAll.Click

        Try
            If Not Me.lstAvailableChannels Is Nothing AndAlso _
               Not Me.lstAvailableChannels.Items Is Nothing AndAlso _
               Me.lstAvailableChannels.Items.Count > 0 Then

                For Each channel As ListViewItem In Me.lstAvailableChannels.Items
                    channel.Checked = False
                Next

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Friend ReadOnly Property AvailableChannelsListIsDirty() As Boolean
        Get
            Return Me.lstAvailableChannels.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new map on each read, keyed by ChannelIndex, with 1 for a checked item and 0 for an
    ''' unchecked one. For example, indices 3 (checked) and 1 (unchecked) give {1: 0, 3: 1}, because
    ''' SortedList orders its entries by key.
    ''' </summary>
    Friend ReadOnly Property AvailableChannels() As SortedList(Of Integer, Integer)
        Get

            Dim _activeChannels As New SortedList(Of Integer, Integer)
            Dim state As Integer

            If Not Me.lstAvailableChannels Is Nothing AndAlso _
               Not Me.lstAvailableChannels.Items Is Nothing AndAlso _
               Me.lstAvailableChannels.Items.Count > 0 Then

                For Each channel As ListViewItem In Me.lstAvailableChannels.Items

                    If channel.Checked = True Then
                        state = 1
                    Else
                        state = 0
                    End If

                    ' A Tag that is not a CChannelData, or a repeated ChannelIndex, throws here,
                    ' and the exception reaches the caller because the getter has no handler.
                    _activeChannels.Add(CType(channel.Tag, CChannelData).ChannelIndex, state)

                Next
            End If

            Return _activeChannels

        End Get
    End Property

End Class
