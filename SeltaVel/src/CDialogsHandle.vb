' Keeps a set of waiting form names and reports whether none is pending; errors are logged, not
' thrown.
Imports WmuxCommonCS.ErrorLogger
Public Class CDialogsHandle
    Implements IDisposable
    Dim m_WaitingForms As ArrayList
    Sub New()
        m_WaitingForms = New ArrayList
    End Sub
    Public Function Add(ByVal Name As String) As Boolean
        Try
            ' Read before adding, so the result shows the prior state: Add("A") on an empty set
            ' returns True, then Add("B") returns False.
            Dim lAlone As Boolean = Alone
            ' Duplicates are stored once, so a single Remove clears a name.
            If (m_WaitingForms IsNot Nothing) AndAlso (Not m_WaitingForms.Contains(Name)) Then
                m_WaitingForms.Add(Name)
            End If
            Return lAlone
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    Public Sub Remove(ByVal Name As String)
        Try
            If (m_WaitingForms IsNot Nothing) AndAlso (m_WaitingForms.Contains(Name)) Then
                m_WaitingForms.Remove(Name)
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Public ReadOnly Property Alone() As Boolean
        Get
            Try
                ' True only when no names are held.
                If (m_WaitingForms.Count < 1) Then Return True Else Return False
            Catch ex As Exception
                addToLog(ex.StackTrace, ex.Message)
            End Try
        End Get
    End Property
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            If m_WaitingForms IsNot Nothing Then
                ' Once the list is set to Nothing, Add and Remove skip their work.
                m_WaitingForms.Clear()
                m_WaitingForms = Nothing
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
End Class
