Imports System.Reflection
Imports System.Threading

''' <summary>
''' Plays steps on a Windows Forms timer of the UI thread while the code under test shows its modal
''' dialogs, as a user would. A waiting step (Add) is tried on each tick until it returns True; an
''' action (Do) runs once, and the script moves past it before it runs, so when it opens a modal
''' dialog the next steps act on that dialog. Message boxes that the code raises meanwhile are
''' answered with MessageAnswer and their texts kept.
''' </summary>
Public NotInheritable Class UiScript
    Implements IDisposable

    Private ReadOnly m_steps As New List(Of Func(Of Boolean))
    Private ReadOnly m_actions As New List(Of Boolean)
    Private ReadOnly m_timer As New System.Windows.Forms.Timer With {.Interval = 250}
    Private m_index As Integer
    Private m_waiting As Boolean
    Public ReadOnly Messages As New List(Of String)
    Public MessageAnswer As DialogResult = DialogResult.Yes
    Public StepError As Exception
    ''' <summary>After this long the script gives up: it closes the open forms, so that the test
    ''' fails instead of hanging.</summary>
    Public TimeoutMs As Integer = 40000
    Private ReadOnly m_clock As New Diagnostics.Stopwatch()

    ''' <summary>Actions are posted through this control's message queue instead of running inside
    ''' the timer's tick: no tick fires while a tick handler runs, so a modal dialog opened by an
    ''' action would otherwise get no further steps.</summary>
    Private ReadOnly m_invoker As New Control()

    Public Sub New()
        m_invoker.CreateControl()
        Dim handle As IntPtr = m_invoker.Handle
        AddHandler m_timer.Tick, AddressOf OnTick
    End Sub

    Public Sub Add(ByVal [step] As Func(Of Boolean))
        m_steps.Add([step])
        m_actions.Add(False)
    End Sub

    Public Sub [Do](ByVal action As Action)
        m_steps.Add(Function()
                        action()
                        Return True
                    End Function)
        m_actions.Add(True)
    End Sub

    ''' <summary>Runs the action from the message queue (not inside a timer tick), as a click does.</summary>
    Public Sub Post(ByVal action As Action)
        m_invoker.BeginInvoke(New Action(Sub()
                                             Try
                                                 action()
                                             Catch ex As Exception
                                                 If StepError Is Nothing Then StepError = ex
                                             End Try
                                         End Sub))
    End Sub

    Public ReadOnly Property Done() As Boolean
        Get
            Return m_index >= m_steps.Count
        End Get
    End Property

    Public Sub Start()
        m_clock.Start()
        m_timer.Start()
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If AnswerMessageBoxes() Then Return
            If m_clock.ElapsedMilliseconds > TimeoutMs Then
                If StepError Is Nothing Then StepError = New TimeoutException("script stopped at step " & m_index)
                m_index = m_steps.Count
                For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    form.Close()
                Next
                Return
            End If
            If m_index >= m_steps.Count OrElse m_waiting Then Return
            Dim index As Integer = m_index
            LastStep = "step " & index & If(m_actions(index), " (action)", " (waiting)")
            If m_actions(index) Then
                m_index = index + 1
                m_invoker.BeginInvoke(New Action(Sub() RunAction(index)))
            Else
                m_waiting = True
                Try
                    If m_steps(index)() Then m_index = index + 1
                Finally
                    m_waiting = False
                End Try
            End If
        Catch ex As Exception
            If StepError Is Nothing Then StepError = ex
            m_index = m_steps.Count
        End Try
    End Sub

    Private Sub RunAction(ByVal index As Integer)
        Try
            m_steps(index)()
        Catch ex As Exception
            If StepError Is Nothing Then StepError = ex
            m_index = m_steps.Count
        End Try
    End Sub

    ''' <summary>Mono shows a message box as a form of its own (MessageBoxForm).</summary>
    Private Function AnswerMessageBoxes() As Boolean
        Dim answered As Boolean = False
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "MessageBoxForm" AndAlso form.Visible Then
                Dim textField As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim text As String = If(textField Is Nothing, form.Text, CStr(textField.GetValue(form)))
                Messages.Add(text)
                form.DialogResult = MessageAnswer
                answered = True
            End If
        Next
        Return answered
    End Function

    ''' <summary>Exceptions that escaped the code's own handlers on the UI thread (as the program's
    ''' Application.ThreadException handler would see them); Mono would otherwise end the
    ''' message loop and dispose every form.</summary>
    Public Shared ReadOnly UnhandledErrors As New List(Of String)
    ''' <summary>The step the last script started, for the report of a UI thread that stopped answering.</summary>
    Public Shared LastStep As String = String.Empty

    ''' <summary>
    ''' Mono's WindowsFormsSynchronizationContext posts through one static control, made on the first
    ''' UI thread of the process. When that thread has ended (another collection's link or script ran
    ''' first), posts (a BackgroundWorker's steps) never run: the calling UI thread takes the control over.
    ''' </summary>
    Public Shared Sub TakeOverPosts()
        Dim invoker As New Control()
        invoker.CreateControl()
        Dim field As FieldInfo = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic Or BindingFlags.Static)
        If field IsNot Nothing Then field.SetValue(Nothing, invoker)
    End Sub

    ''' <summary>Runs the action on a thread of its own (single-threaded apartment) and waits for it.</summary>
    Public Shared Sub RunOnUiThread(ByVal action As Action, ByVal timeoutMs As Integer)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Dim onError As ThreadExceptionEventHandler = Sub(sender, e)
                                                                                      SyncLock UnhandledErrors
                                                                                          UnhandledErrors.Add(e.Exception.ToString())
                                                                                      End SyncLock
                                                                                  End Sub
                                     AddHandler Application.ThreadException, onError
                                     TakeOverPosts()
                                     Try
                                         action()
                                     Catch ex As Exception
                                         failure = ex
                                     Finally
                                         RemoveHandler Application.ThreadException, onError
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(timeoutMs) Then
            Throw New TimeoutException("the UI did not finish in time; last: " & LastStep & "; messages: " & String.Join(" | ", OpenMessageBoxes()))
        End If
        If failure IsNot Nothing Then
            Throw New Exception("UI thread failed", failure)
        End If
    End Sub

    Private Shared Function OpenMessageBoxes() As List(Of String)
        Dim texts As New List(Of String)
        Try
            For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                texts.Add(form.GetType().Name & ":" & form.Text)
            Next
        Catch ex As Exception
        End Try
        Return texts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
        m_invoker.Dispose()
    End Sub
End Class

''' <summary>
''' A user's walk through a wizard, one call a tick: it keeps the names of the pages shown ("-" for
''' none) and clicks Next, through post, once a page, again after 5 s if the page stays.
''' </summary>
Public NotInheritable Class WizardWalk
    Public ReadOnly Pages As New List(Of String)
    Private m_lastClick As Date = Date.MinValue

    Public Sub NextOnce(ByVal wizard As WizardControl.Wizard, ByVal post As Action(Of Action))
        Dim page As String = If(wizard.CurrentPage Is Nothing, "-", wizard.CurrentPage.Name)
        If Pages.Count = 0 OrElse Pages(Pages.Count - 1) <> page Then
            Pages.Add(page)
            m_lastClick = Date.MinValue
        End If
        If wizard.NextButton.Enabled AndAlso Date.Now > m_lastClick.AddSeconds(5) Then
            m_lastClick = Date.Now
            post(Sub() wizard.NextButton.PerformClick())
        End If
    End Sub
End Class
