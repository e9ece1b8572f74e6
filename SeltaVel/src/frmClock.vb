' Shows a date and a time in two pickers that the user can edit or let follow the PC clock, and
' hands the combined value to UpdateTime listeners. The DT property is the bridge: its getter
' rebuilds the shared m_Date from the pickers, and its setter writes m_Date back into them through
' ToUpdate. The dirty flags record which picker the user has touched since the last sync, so
' programmatic writes leave that picker alone. While the checkbox is checked, a timer pushes the
' current time in and the manual controls are disabled.
Option Compare Text
Imports WmuxCommonCS
Imports BraveRo.UIMethods
Public Class frmClock
    Public Event UpdateTime(ByRef DT As Date)
    ''' <summary>
    ''' Last synced value; the change handlers compare picker text against its formatted strings to
    ''' detect user edits.
    ''' </summary>
    Private m_Date As Date

    ''' <summary>
    ''' Set by the change and key handlers once the form is loaded; while set, ToUpdate skips that
    ''' picker so a user edit is not overwritten. Refresh and checkbox toggles clear them.
    ''' </summary>
    Private TimeIsDirty As Boolean = False
    Private DateIsDirty As Boolean = False
    ''' <summary>
    ''' Stays False until Load, so value changes during construction, including the DT assignment in
    ''' the constructor, do not mark pickers dirty.
    ''' </summary>
    Private IsLoaded As Boolean = False

    Public Sub New(ByVal Site As String, ByVal CurrDT As Date)

        ' This call is required by the Windows Form Designer.
        Me.New()
        Me.Text = Me.Text & " - " & GlobalConsts.SITE_STR & " " & Site

        'Change Custom date value
        DT = CurrDT
        ' These are the culture's long time and short date patterns, the same ones
        ' ToLongTimeString and ToShortDateString produce, so the text comparisons in the change
        ' handlers match when nothing was edited.
        dtpTime.Format = DateTimePickerFormat.Custom
        dtpTime.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern ' settings 
        dtpDate.Format = DateTimePickerFormat.Custom
        dtpDate.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern ' settings 

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Call ApplyCultureToForm(Me)

    End Sub

    Property DT() As Date
        Get
            FromUpdate()
            Return m_Date
        End Get
        Set(ByVal Value As Date)
            ' While following the PC clock, values from outside are dropped; the timer writes
            ' m_Date directly instead.
            If Not Me.chkUsePCTime.Checked Then
                m_Date = Value
                ToUpdate()
            End If
        End Set
    End Property

    Private Function ToUpdate() As Boolean
        Try
            If Not TimeIsDirty Then
                dtpTime.Tag = m_Date
                dtpTime.Value = m_Date
            End If

            If Not DateIsDirty Then
                dtpDate.Tag = m_Date
                dtpDate.Value = m_Date
            End If

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Function FromUpdate() As Boolean
        Try

            ' Takes the day from the date picker and hours, minutes and seconds from the time
            ' picker; a time picker at 14:05:09.500 gives 14:05:09 on the date picker's day, with
            ' milliseconds dropped.
            m_Date = New Date(dtpDate.Value.Year, dtpDate.Value.Month, dtpDate.Value.Day, dtpTime.Value.Hour, dtpTime.Value.Minute, dtpTime.Value.Second)
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub chkUsePCTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsePCTime.CheckedChanged
        Try
            With chkUsePCTime
                ' Acts only on a real transition, checking while the timer is stopped or
                ' unchecking while it runs; other combinations just clear the flags below.
                If Not tmrClock.Enabled Then
                    If .Checked Then
                        TimeIsDirty = False
                        DateIsDirty = False
                        ' One immediate tick shows the current time without waiting for the first
                        ' interval.
                        tmrClock_Tick(Nothing, Nothing)
                        tmrClock.Enabled = True
                        btnRefresh.Enabled = False
                        dtpDate.Enabled = False
                        dtpTime.Enabled = False
                    End If
                Else
                    If Not .Checked Then
                        tmrClock.Enabled = False
                        btnRefresh.Enabled = True
                        dtpDate.Enabled = True
                        dtpTime.Enabled = True
                    End If
                End If
            End With
            TimeIsDirty = False
            DateIsDirty = False

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub tmrClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClock.Tick
        Try
            ' Assigns m_Date directly because the DT setter refuses values while the checkbox is
            ' checked.
            m_Date = Date.Now
            ToUpdate()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            TimeIsDirty = False
            DateIsDirty = False
            ' Reading DT first collects the picker values; because a property is passed ByRef, VB
            ' writes the handler's value back through the setter, and with the flags just cleared
            ' both pickers take it.
            RaiseEvent UpdateTime(DT)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub dtpTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTime.ValueChanged, dtpTime.TextChanged
        Try
            If IsLoaded Then
                ' Also runs on TextChanged; under Option Compare Text this comparison ignores
                ' case.
                If dtpTime.Text <> m_Date.ToLongTimeString Then
                    TimeIsDirty = True
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub dtpDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.TextChanged

    End Sub

    Private Sub dtpDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged

        Try
            If IsLoaded Then
                If dtpDate.Text <> m_Date.ToShortDateString Then
                    DateIsDirty = True
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnSetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetTime.Click
        Try
            ' Commits the picker values to m_Date without raising UpdateTime.
            FromUpdate()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmClock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.IsLoaded = True
    End Sub

    Private Sub dtpDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtpDate.KeyPress
        Try
            If IsLoaded Then
                ' Any key press counts as an edit, even if the value ends up unchanged.
                DateIsDirty = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub dtptime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtpTime.KeyPress
        Try
            If IsLoaded Then
                TimeIsDirty = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
End Class
