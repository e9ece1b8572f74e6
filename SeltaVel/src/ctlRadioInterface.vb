' A user control that shows radio monitoring through an embedded RadioView control, two RSS
' balance icons and an optional transmit-ratio panel. adjust sets the view's mode and styling and
' decides whether the ratio panel is shown. startMonitor, stopMonitor and ClearRemoteData drive
' RadioView and clear the ratio display. MonitorRSSBalance and AtddUpdatedData refresh the icons
' and ratio from the shared LinkManager, site reflector and monitor objects. The action methods
' catch every exception and write it to ErrorLogger instead of passing it on.
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic.CCD

Imports BraveRo
Imports WmuxCommonCS
Imports WmuxWizard

Public Class ctlRadioInterface

    ''' <summary>
    ''' The control hides itself and uses the Minimal view when ARA is not supported. The bar
    ''' styling is applied in both cases.
    ''' </summary>
    Public Sub adjust(ByVal p_isAraSupported As Boolean)
        Try
            If p_isAraSupported Then
                Me.Visible = True
                RadioView.Type = RadioViewCtrl.eType.Normal
            Else
                Me.Visible = False
                RadioView.Type = RadioViewCtrl.eType.Minimal
            End If
            RadioView.UpdateItemsText()
            RadioView.StartBarColor = Color.LightGreen
            RadioView.BarColor = Color.ForestGreen
            RadioView.BarSize = 44
            RadioView.LimitBorder = False
            RadioView.LimitColor = Color.Green
            ' Panel visibility is recomputed from IsAtddSupported on every call, so calling adjust
            ' again picks up changed product or master data.
            If Me.IsAtddSupported Then
                Me.pnlTxRatio.Visible = True
            Else
                Me.pnlTxRatio.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub startMonitor()
        Try
            ' RefreshData is set on every call, but StartMonitor runs only when the view is
            ' inactive, so repeated calls do not restart monitoring.
            RadioView.RefreshData = True
            If Not RadioView.Active Then RadioView.StartMonitor()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub stopMonitor(ByVal p_forceReset As Boolean)
        Try
            ' After stopping, the ratio control, both RSS icons and both site labels are cleared
            ' so no stale readings remain.
            RadioView.StopMonitor(p_forceReset)
            ctlTxRatio.Clear()
            Me.rssIconLocal.Visible = False
            Me.rssIconRemote.Visible = False
            Me.lblLocal.Text = String.Empty
            Me.lblRemote.Text = String.Empty
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public ReadOnly Property IsStopped() As Boolean
        Get
            Return RadioView.IsStopped
        End Get
    End Property

    Public ReadOnly Property Active() As Boolean
        Get
            Return RadioView.Active
        End Get
    End Property

    Public Sub ClearRemoteData()
        Try
            RadioView.ClearRemoteMonitor()
            ctlTxRatio.Clear()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub MonitorRSSBalance()
        Try
            ' -3 is neither 0 nor one of ±1 or ±2, so an unread value matches no branch below and
            ' leaves that icon untouched.
            Dim LRSSBalance As Integer = -3
            Dim RRSSBalance As Integer = -3

            If Not LinkManager.LinkAvailable Then Exit Sub
            If LocalMonitor Is Nothing OrElse LocalMonitor.MonitorDataObj Is Nothing Then Exit Sub
            If LocalSiteReflector.AntennaParamsObj Is Nothing OrElse RemoteSiteReflector.AntennaParamsObj Is Nothing Then Exit Sub

            ' The icons are hidden and nothing else is evaluated unless both ends report the
            ' CrossPolFullFunctionalAra antenna type.
            If RemoteSiteReflector.AntennaParamsObj.AntennaType <> GlobalConsts.eAntennaType.CrossPolFullFunctionalAra OrElse _
              LocalSiteReflector.AntennaParamsObj.AntennaType <> GlobalConsts.eAntennaType.CrossPolFullFunctionalAra Then
                'Note: in XPIC condition the Radio is not ours
                rssIconLocal.Visible = False
                rssIconRemote.Visible = False
                Return
            End If

            LRSSBalance = LocalMonitor.MonitorDataObj.RSSBalance
            If RemoteMonitor IsNot Nothing AndAlso RemoteMonitor.MonitorDataObj IsNot Nothing Then
                RRSSBalance = RemoteMonitor.MonitorDataObj.RSSBalance
            End If

            ' A balance of 0 hides the icon. Values outside -2 to +2, other than 0, leave the
            ' icon's image and visibility as they were.
            If LRSSBalance = 0 Then
                rssIconLocal.Visible = False
            End If

            If RRSSBalance = 0 Then
                rssIconRemote.Visible = False
            End If

            If LRSSBalance = -1 OrElse LRSSBalance = +1 Then
                Me.rssIconLocal.Image = My.Resources.rss_warning
                ' Adding 2 maps a balance of -2 to +2 onto indices 0 to 4 of RSS_BALANCE. For
                ' example, -1 gives index 1 and +1 gives index 3.
                Me.ToolTipLocal.SetToolTip(Me.rssIconLocal, CRSSNotifier.RSS_BALANCE(LRSSBalance + 2))
                Me.ToolTipLocal.ToolTipIcon = ToolTipIcon.Warning
                Me.rssIconLocal.Visible = True
            ElseIf LRSSBalance = -2 OrElse LRSSBalance = +2 Then
                Me.rssIconLocal.Image = My.Resources.rss_error
                Me.ToolTipLocal.SetToolTip(Me.rssIconLocal, CRSSNotifier.RSS_BALANCE(LRSSBalance + 2))
                Me.ToolTipLocal.ToolTipIcon = ToolTipIcon.Error
                Me.rssIconLocal.Visible = True
            End If

            'CHECK IF REMOTE NEEDED
            If RemoteMonitor Is Nothing OrElse RemoteMonitor.MonitorDataObj Is Nothing Then Return

            If RRSSBalance = -1 OrElse RRSSBalance = +1 Then
                Me.rssIconRemote.Image = My.Resources.rss_warning
                Me.ToolTipRemote.SetToolTip(Me.rssIconRemote, CRSSNotifier.RSS_BALANCE(RRSSBalance + 2))
                Me.ToolTipRemote.ToolTipIcon = ToolTipIcon.Warning
                Me.rssIconRemote.Visible = True
            ElseIf RRSSBalance = -2 OrElse RRSSBalance = +2 Then
                Me.rssIconRemote.Image = My.Resources.rss_error
                Me.ToolTipRemote.SetToolTip(Me.rssIconRemote, CRSSNotifier.RSS_BALANCE(RRSSBalance + 2))
                Me.ToolTipRemote.ToolTipIcon = ToolTipIcon.Error
                Me.rssIconRemote.Visible = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This acts only when a master ATDD object exists and the caller's community type equals the
    ''' local master community type. A HSSTxRatio of -1 means no desired ratio is shown.
    ''' </summary>
    Friend Sub AtddUpdatedData(ByVal p_communityType As GlobalConsts.eCommunityType)
        Try
            If Not MasterSiteReflector.AtddMasterObj Is Nothing AndAlso p_communityType = LocalSiteReflector.MasterCommunityType Then
                Dim HSSTxRatio As Integer = -1
                Dim newText As String = GlobalResource.ctlRadioInterfaceTxt_lblTxRatioF

                If Not MasterSiteReflector.HSSState Is Nothing Then
                    ' The desired ratio is passed on only during MasterARPRecovery or
                    ' MasterSwitchReset. With zero trunks, the label also switches from the F text
                    ' to the plain text.
                    If MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.MasterARPRecovery _
                    OrElse MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.MasterSwitchReset Then

                        HSSTxRatio = MasterSiteReflector.AtddMasterObj.Desired
                        If LinkManager.BasicDataObj.CurrentTrunksNbr = 0 Then newText = GlobalResource.ctlRadioInterfaceTxt_lblTxRatio
                    End If
                End If

                ' For ATPCMinimized the raw values are used. Otherwise both values are mirrored on
                ' a 1000 scale, so current 300 becomes 700 and desired 400 becomes 600.
                If p_communityType = GlobalConsts.eCommunityType.ATPCMinimized Then
                    Me.ctlTxRatio.AtddUpdatedData(MasterSiteReflector.AtddMasterObj.Current, HSSTxRatio)
                Else
                    ' The -1 marker is excluded from mirroring so it is not turned into 1001.
                    If HSSTxRatio <> -1 Then HSSTxRatio = 1000 - HSSTxRatio
                    Me.ctlTxRatio.AtddUpdatedData(1000 - MasterSiteReflector.AtddMasterObj.Current, HSSTxRatio)
                End If
                ' The text is compared first so the label is only reassigned when its text
                ' actually changes.
                If Not Me.lblTxRatio.Text.Equals(newText) Then Me.lblTxRatio.Text = newText
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub pnlTxRatio_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTxRatio.Paint
        Const borderPixels As Integer = 1
        DrawRectangle(SystemColors.Highlight, borderPixels, e)
    End Sub

    Private Sub DrawRectangle(ByVal p_color As Color, ByVal p_borderPixels As Integer, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Using brush As New SolidBrush(p_color), pen As New Pen(brush, p_borderPixels)
                ' Width-1 and Height-1 keep the right and bottom edges of the 1-pixel pen inside
                ' the panel's drawable area.
                e.Graphics.DrawRectangle( _
                pen, _
                New Rectangle(0, 0, pnlTxRatio.Width - 1, pnlTxRatio.Height - 1))
            End Using
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub lblTxRatio_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTxRatio.MouseClick
        ' A click on the label moves keyboard focus to it.
        lblTxRatio.Focus()
    End Sub

    Friend ReadOnly Property IsAtddSupported() As Boolean
        Get
            ' This needs ATDD support on both the local and the remote product and a supported
            ' master object. The Is Nothing test short-circuits before Supported is read.
            If LocalProductId.AtddSupported _
            AndAlso RemoteProductId.AtddSupported _
            AndAlso Not MasterSiteReflector.AtddMasterObj Is Nothing _
            AndAlso MasterSiteReflector.AtddMasterObj.Supported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Friend Property TxRatioMonitorEnabled() As Boolean
        Get
            Return Me.ctlTxRatio.MonitorEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The setter does nothing when ATDD is unsupported. When it is supported, it also
            ' makes the panel visible. The getter reads the ratio control regardless.
            If Me.IsAtddSupported Then
                If Not Me.pnlTxRatio.Visible Then Me.pnlTxRatio.Visible = True
                Me.ctlTxRatio.MonitorEnabled = value
            End If
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        UIMethods.ApplyCultureToForm(Me)

        RadioView.CaptionSub = GlobalResource.ctlRadioInterfaceTxt_RssTitle
        ' PadLeft to the current length plus 4 prefixes the caption with exactly four spaces.
        RadioView.CaptionSub = RadioView.CaptionSub.PadLeft(4 + RadioView.CaptionSub.Length)
    End Sub
End Class
