' Implements a Windows Forms user control, behind ITDMServiceControl, that shows TDM line state
' and drop counters for the local and remote sides of a link, an optional one-row backup view, and
' a quality bar. TDMView holds two rows per trunk: the status row at index 2*i and the drops row
' at 2*i+1. Column 2 holds the local side and column 3 the remote side. setLineStatuses passes raw
' status codes through StatusLine, which writes the row text and records the decoded LineStatus
' per side. It then combines both sides into each trunk's row icon, so an icon reflects whatever
' the other side last stored. setTdmCurrentDrops shows each counter relative to a per-side
' baseline. Rows are built by SetTDMView when VisibleTDMViewAra is set, and the backup view and
' its colours are managed by TDMBackupUpdate when exactly one trunk is in use and
' TDMBackupSupported holds.
Option Compare Text

Imports System.ComponentModel
Imports WmuxBusinessLogic
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS
Imports WmuxCommonCS.Utilities
Imports System.Runtime.InteropServices
Imports BraveRo

Public Class ctlTDMService1000
    Implements BraveRo.Interfaces.ITDMServiceControl

    ''' <summary>
    ''' Per-trunk baseline for the local side: the drops row shows the reported counter minus this
    ''' value. setTdmCurrentDrops sets it to the reported counter when counters are cleared, and
    ''' sets it to 0 when the counter falls below it, so the UInteger subtraction there never goes
    ''' negative. Four entries cover trunk indices 0 to 3.
    ''' </summary>
    Private m_tdmCurrentDropsLocal() As UInteger = New UInteger(3) {}
    ''' <summary>
    ''' Same baseline for the remote side, used when setTdmCurrentDrops is called with p_isLocal
    ''' False.
    ''' </summary>
    Private m_tdmCurrentDropsRemote() As UInteger = New UInteger(3) {}

    ''' <summary>
    ''' Active backup link last applied by TDMBackupUpdate; any difference from the reported link
    ''' there triggers a new layout and recolouring of both views.
    ''' </summary>
    Private m_currentTDMActiveLink As CTDMBackupState.eTDMBackupCurrentActiveLinks = -1
    ''' <summary>
    ''' Values are spaced so that LineStatusTotal can tell local/remote pairs apart by their sum.
    ''' StatusLine takes raw codes equal to these values as they are, and maps &amp;H100 to
    ''' loopback.
    ''' </summary>
    Private Enum LineStatus
        lsNone = 0
        lsNoAlarm = 1
        lsAIS = 8
        lsLOS = 64
        lsLoopBack = 128
    End Enum

    ''' <summary>
    ''' Decoded status per trunk index, written by StatusLine: this array for column 2 (local), the
    ''' next one for column 3 (remote). The backup line stores its state at index 1. Each array has
    ''' five entries, indices 0 to 4.
    ''' </summary>
    Private m_localLineStatus(4) As LineStatus
    Private m_remoteLineStatus(4) As LineStatus

#Region "Construction"
    ''' <summary>
    ''' Caption for the quality bar while the link is not evaluated: five spaces, then the resource
    ''' text. The constructor pads the same text with only four spaces, so the first
    ''' araTdmQualityUpdate finds CaptionSub different, replaces it and forces a data push.
    ''' </summary>
    Private ReadOnly TDM_QUALITY As String = Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & GlobalResource.ctlTDMService1000Txt_TdmViewARA
    ''' <summary>
    ''' Caption used while the local monitor reports IsTDMEvaluated, padded the same way so the
    ''' equality tests in araTdmQualityUpdate can match it.
    ''' </summary>
    Private ReadOnly TDM_QUALITY_EVAL As String = Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & GlobalResource.genMsg_ETBE_Eval

    Public Sub New()
        'This call is required by the Windows form Designer.
        InitializeComponent()

        'Culture
        UIMethods.ApplyCultureToForm(Me)
        TDMView.killFlicking()
        TDMViewExternal.killFlicking()

        TDMViewARA.CaptionSub = GlobalResource.ctlTDMService1000Txt_TdmViewARA
        ' PadLeft to the text length plus 4 prepends exactly four spaces; for example, a
        ' 10-character caption becomes 14 characters.
        TDMViewARA.CaptionSub = TDMViewARA.CaptionSub.PadLeft(4 + TDMViewARA.CaptionSub.Length)
    End Sub

#End Region

    ''' <summary>
    ''' Writes each trunk's drop count into the drops rows (index 2*i+1) of the local or remote
    ''' column and maintains that side's baseline. Returns False when TDMView has no rows or on any
    ''' exception, which is logged; otherwise it returns True.
    ''' </summary>
    Friend Function setTdmCurrentDrops(ByVal p_clearCounters As Boolean, ByVal p_isLocal As Boolean) As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.setTdmCurrentDrops
        setTdmCurrentDrops = True 'To handle errors

        Try
            Dim iLocal As Integer
            Dim monitorDataObj As CMonitorDataObj
            Dim currentTDMCurrentDrops() As UInteger
            currentTDMCurrentDrops = New UInteger(3) {}
            Dim LvItem As ListViewItem
            Dim LvSubItem As ListViewItem.ListViewSubItem
            Dim tdmCurrentDrops As UInteger

            If TDMView.Items.Count > 0 Then
                Dim idu As CIDU
                Dim productId As CProductID
                If p_isLocal Then
                    monitorDataObj = Link.LocalMonitor.MonitorDataObj
                    ' The field array itself is referenced, not copied, so baseline changes made
                    ' below persist until the next call.
                    currentTDMCurrentDrops = m_tdmCurrentDropsLocal
                    idu = Link.LocalSiteReflector.IDUObj
                    ' Column 2 is the local side and column 3 the remote side, the same layout
                    ' StatusLine, clear and ClearRemote use.
                    iLocal = 2
                    productId = Link.LocalProductId
                Else
                    monitorDataObj = Link.RemoteMonitor.MonitorDataObj
                    currentTDMCurrentDrops = m_tdmCurrentDropsRemote
                    idu = Link.RemoteSiteReflector.IDUObj
                    iLocal = 3
                    productId = Link.RemoteProductId
                End If

                ' The trunk count decides how many drops rows are refreshed. The baseline arrays
                ' hold four entries, so a count above 4 ends in the Catch and the function returns
                ' False.
                For i As Integer = 0 To Link.BasicDataObj.CurrentTrunksNbr - 1

                    ' A negative counter means unavailable; it is shown as 0 with a 0 baseline.
                    Dim reportedDrops As Long = Convert.ToInt64(monitorDataObj.get_TDMCurrentDrops(i))
                    If reportedDrops > -1 Then
                        tdmCurrentDrops = Convert.ToUInt32(reportedDrops)
                        'Case the counters were cleared, in order not to allow current drops to be a a negative value
                        If p_clearCounters Then
                            ' Clearing stores the current counter as the new zero point. Example:
                            ' a report of 120 while clearing gives baseline 120 and display 0; a
                            ' later report of 125 displays 5.
                            currentTDMCurrentDrops(i) = tdmCurrentDrops
                        Else
                            ' A counter lower than the baseline resets the baseline to 0, so the
                            ' raw value is shown: with baseline 120, a report of 3 displays 3.
                            If currentTDMCurrentDrops(i) > tdmCurrentDrops Then
                                currentTDMCurrentDrops(i) = 0
                            End If
                        End If
                    Else
                        tdmCurrentDrops = 0
                        currentTDMCurrentDrops(i) = 0
                    End If

                    ' The drops row of trunk i sits directly after its status row.
                    LvItem = TDMView.Items(1 + 2 * i)
                    LvSubItem = LvItem.SubItems(iLocal)
                    Dim txt As String = (tdmCurrentDrops - currentTDMCurrentDrops(i)).ToString
                    ' Text is assigned only when it differs, so unchanged cells are not rewritten
                    ' on every refresh.
                    If Not LvSubItem.Text.Equals(txt) Then LvSubItem.Text = txt
                Next i

                ' For this IDU type, when clearing on a product without TdmTypeSupported, every
                ' baseline entry is set equal to trunk 0's. This runs after the rows were drawn,
                ' so it only affects the values shown from the next call on.
                If Not idu Is Nothing AndAlso idu.Type = BLConsts.eIDUType.IDUFastE1 Then 'Mechuadat E1 GOCHE
                    If p_clearCounters AndAlso Not productId.TdmTypeSupported Then
                        For i As Integer = 0 To currentTDMCurrentDrops.Length - 1
                            currentTDMCurrentDrops(i) = currentTDMCurrentDrops(0)
                        Next
                    End If
                End If

                ' clear unused rows
                For i As Integer = Link.BasicDataObj.CurrentTrunksNbr To Link.LinkManager.MaximalService - 1

                    ' Drops rows for trunk indices from the current count up to MaximalService - 1
                    ' are blanked. Cells that are already empty are skipped rather than rewritten.
                    LvItem = TDMView.Items(1 + 2 * i)
                    LvSubItem = LvItem.SubItems(iLocal)
                    If LvSubItem.Text.Equals(String.Empty) Then Continue For
                    LvSubItem.Text = String.Empty
                Next
            Else
                ' No rows exist yet, so the call reports False without touching the baselines.
                setTdmCurrentDrops = False
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            setTdmCurrentDrops = False
        End Try

    End Function

    ''' <summary>
    ''' Decodes each trunk's TDM line status for one side into the status rows (index 2*i) and keeps
    ''' the backup view in step for single-trunk links. It then sets each status row's icon from the
    ''' combined local and remote state. Returns True only when TDMView has rows and no exception
    ''' occurred; with no rows it falls through to the default False.
    ''' </summary>
    Friend Function setLineStatuses(ByVal p_isLocal As Boolean) As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.setLineStatuses
        Try
            If TDMView.Items.Count > 0 Then
                Dim monitorDataObj As CMonitorDataObj
                Dim iLocal As Integer

                If p_isLocal Then
                    monitorDataObj = Link.LocalMonitor.MonitorDataObj
                    iLocal = 2
                Else
                    monitorDataObj = Link.RemoteMonitor.MonitorDataObj
                    iLocal = 3
                End If
                'TDM line status
                For iTrunk As Integer = 0 To Link.BasicDataObj.CurrentTrunksNbr - 1
                    ' Update backup views TDM line state  before last 1+1 views update
                    If Link.BasicDataObj.CurrentTrunksNbr = 1 AndAlso TDMBackupSupported AndAlso _
                        TDMUpdateViews() Then
                        ' With one trunk and backup support, status index 1 belongs to the backup
                        ' line. RelativePosition 1 maps it to row 0 of TDMViewExternal while it is
                        ' still stored at index 1 of the status arrays. On the first pass the
                        ' external view may have no row yet, so StatusLine leaves it untouched;
                        ' the row is filled on the next call, after TDMBackupUpdate has created
                        ' it.
                        StatusLine(monitorDataObj.get_TDMLineStatus(1), 1, TDMViewExternal, iLocal, 1)
                        ' Updates the backup label, the layout and which view looks active, after
                        ' the backup row's state was read.
                        TDMBackupUpdate()
                    End If
                    ' Main status row for this trunk; StatusLine also records the decoded state
                    ' that the icon step below reads.
                    StatusLine(monitorDataObj.get_TDMLineStatus(iTrunk), iTrunk, TDMView, iLocal)

                    'Clear backup views (Local, remote state and active configuration) in case
                    'that the backup is no longer supported
                    If TDMViewExternal.Visible AndAlso Not TDMBackupSupported Then
                        ' Backup support went away while the external view was shown. The code
                        ' hides that view and its labels, shrinks the panel to end 2 pixels below
                        ' TDMView, and gives the main header its default highlighted colours.
                        TDMViewExternal.Visible = False
                        lblgTDMExternal.Visible = False
                        lblTDMBackupActive.Visible = False
                        pnlTDM.Height = TDMView.Top + TDMView.Height + 2
                        lblTDM.ForeColor = SystemColors.HighlightText
                        lblgTDM.BackColor = SystemColors.Highlight
                        lblgTDM.BackColorDark = SystemColors.Highlight
                        lblgTDM.BackColorLight = SystemColors.InactiveCaption

                        ' TDMBackupUpdate disables the quality bar whenever the air link is not
                        ' the active one, so a disabled bar means TDMView is still dimmed; restore
                        ' its backgrounds and re-enable the bar.
                        If Not TDMViewARA.Enabled Then
                            TDMViewExternal.BackColor = System.Drawing.SystemColors.ControlLight
                            TDMView.BackColor = System.Drawing.SystemColors.Window
                            Color_ListView(Me.TDMView, System.Drawing.SystemColors.Window)
                            TDMViewARA.Enabled = True
                        End If
                    End If

                Next iTrunk

                'Set Images for TDM view and backup TDM view
                Select Case Link.BasicDataObj.CurrentTrunksNbr
                    ' Icons go on status rows 0, 2, 4 and 6, each combining that trunk's local and
                    ' remote states through LineStatusIcon. A count above 4 matches no case and
                    ' leaves the icons unchanged.
                    Case 0
                        'None
                    Case 1
                        If TDMBackupSupported Then
                            Dim image As Integer = LineStatusIcon(m_localLineStatus(1), m_remoteLineStatus(1))
                            ' The backup row's icon is replaced only by a non-zero icon that
                            ' differs, so a combined result of 0 keeps the previous icon.
                            If Not image = 0 AndAlso Not image = TDMViewExternal.Items(0).ImageIndex Then TDMViewExternal.Items(0).ImageIndex = image
                        End If
                        TDMView.Items(0).ImageIndex = LineStatusIcon(m_localLineStatus(0), m_remoteLineStatus(0))
                    Case 2
                        TDMView.Items(0).ImageIndex = LineStatusIcon(m_localLineStatus(0), m_remoteLineStatus(0))
                        TDMView.Items(2).ImageIndex = LineStatusIcon(m_localLineStatus(1), m_remoteLineStatus(1))
                    Case 3
                        TDMView.Items(0).ImageIndex = LineStatusIcon(m_localLineStatus(0), m_remoteLineStatus(0))
                        TDMView.Items(2).ImageIndex = LineStatusIcon(m_localLineStatus(1), m_remoteLineStatus(1))
                        TDMView.Items(4).ImageIndex = LineStatusIcon(m_localLineStatus(2), m_remoteLineStatus(2))
                    Case 4
                        TDMView.Items(0).ImageIndex = LineStatusIcon(m_localLineStatus(0), m_remoteLineStatus(0))
                        TDMView.Items(2).ImageIndex = LineStatusIcon(m_localLineStatus(1), m_remoteLineStatus(1))
                        TDMView.Items(4).ImageIndex = LineStatusIcon(m_localLineStatus(2), m_remoteLineStatus(2))
                        TDMView.Items(6).ImageIndex = LineStatusIcon(m_localLineStatus(3), m_remoteLineStatus(3))
                End Select

                ' clear unused rows
                For iTrunk As Integer = Link.BasicDataObj.CurrentTrunksNbr To Link.LinkManager.MaximalService - 1
                    ' Status rows of unused trunks lose their text and icon; assigning Nothing to
                    ' the Integer ImageIndex sets it to 0.
                    TDMView.Items(2 * iTrunk).SubItems(iLocal).Text = String.Empty
                    TDMView.Items(2 * iTrunk).ImageIndex = Nothing
                Next iTrunk
                setLineStatuses = True
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            setLineStatuses = False
        End Try
    End Function

    ''' <summary>
    ''' Blanks the quality bar values (sub-items 1 and 2), both side columns of TDMView, and the
    ''' backup row. It also resets their icons to image 0 and hides the backup label. It does
    ''' nothing when p_isARASupported is False; errors are logged and swallowed.
    ''' </summary>
    Public Sub clear(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.clear
        Try
            If p_isARASupported Then
                For i As Integer = 0 To TDMViewARA.Items.Count - 1

                    TDMViewARA.Items(i).SubItems(1).Text = ""
                    TDMViewARA.Items(i).SubItems(2).Text = ""

                    ' Only positive indices are reset, so an item without an image (-1) keeps that
                    ' state.
                    If TDMViewARA.Items(i).ImageIndex > 0 Then
                        TDMViewARA.Items(i).ImageIndex = 0
                    End If
                Next i

                For i As Integer = 0 To TDMView.Items.Count - 1

                    TDMView.Items(i).SubItems(2).Text = ""
                    TDMView.Items(i).SubItems(3).Text = ""

                    If TDMView.Items(i).ImageIndex > 0 Then
                        TDMView.Items(i).ImageIndex = 0
                    End If

                Next i

                If TDMViewExternal.Visible Then

                    TDMViewExternal.Items(0).SubItems(2).Text = ""
                    TDMViewExternal.Items(0).SubItems(3).Text = ""

                    If TDMViewExternal.Items(0).ImageIndex > 0 Then
                        TDMViewExternal.Items(0).ImageIndex = 0
                    End If

                    lblTDMBackupActive.Visible = False

                End If
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Works like clear but only for the remote side: sub-item 2 of the quality bar and column 3 of
    ''' the other views. Icons are reset as well, since each icon is derived from both sides'
    ''' states.
    ''' </summary>
    Public Sub ClearRemote(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.ClearRemote
        Try
            If p_isARASupported Then
                For i As Integer = 0 To TDMViewARA.Items.Count - 1

                    TDMViewARA.Items(i).SubItems(2).Text = ""

                    If TDMViewARA.Items(i).ImageIndex > 0 Then
                        TDMViewARA.Items(i).ImageIndex = 0
                    End If
                Next i

                For i As Integer = 0 To TDMView.Items.Count - 1

                    TDMView.Items(i).SubItems(3).Text = ""

                    If TDMView.Items(i).ImageIndex > 0 Then
                        TDMView.Items(i).ImageIndex = 0
                    End If

                Next i

                If TDMViewExternal.Visible Then

                    TDMViewExternal.Items(0).SubItems(3).Text = ""

                    If TDMViewExternal.Items(0).ImageIndex > 0 Then
                        TDMViewExternal.Items(0).ImageIndex = 0
                    End If

                End If
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the local or remote TDM quality to the quality bar when it changed, and keeps the
    ''' bar's caption in step with the local monitor's evaluation flag. The Static locals keep the
    ''' last value sent for each side between calls; in VB each instance gets its own copies. Only
    ''' ctSingleLocal and ctSingleRemote read a monitor value.
    ''' </summary>
    Public Sub araTdmQualityUpdate(ByVal p_clearCounters As Boolean, ByVal p_communityType As eCommunityType) Implements BraveRo.Interfaces.ITDMServiceControl.araTdmQualityUpdate
        ' Both caches start at -1, so on the first call any quality other than -1 counts as a
        ' change.
        Static CurrentTDMValue As Integer = -1
        Static CurrentRemoteTDMQuality As Integer = -1
        Try
            If TDMViewARA.Items.Count > 0 Then
                Dim monitorObj As CMonitorReflectionObj = Nothing
                Dim br As Boolean = False
                Select Case p_communityType
                    Case eCommunityType.ctSingleLocal
                        If Not Link.LocalMonitor Is Nothing Then
                            monitorObj = Link.LocalMonitor
                            ' Sub-item 1 shows the local value and sub-item 2 the remote one.
                            ' CompareTDMValues updates the cache passed ByRef whenever it reports
                            ' a change.
                            br = CompareTDMValues(CurrentTDMValue, TDMViewARA.Items(0).SubItems(1).Text, monitorObj.TDMQuality)
                        End If
                    Case eCommunityType.ctSingleRemote
                        If Not Link.RemoteMonitor Is Nothing Then
                            monitorObj = Link.RemoteMonitor
                            br = CompareTDMValues(CurrentRemoteTDMQuality, TDMViewARA.Items(0).SubItems(2).Text, monitorObj.TDMQuality)
                        End If
                End Select

                ' The caption follows the local monitor's IsTDMEvaluated flag for either community
                ' type, and switching captions also forces a data push.
                If Link.LocalMonitor IsNot Nothing AndAlso Link.LocalMonitor.IsTDMEvaluated Then
                    If Not TDMViewARA.CaptionSub = TDM_QUALITY_EVAL Then
                        TDMViewARA.CaptionSub = TDM_QUALITY_EVAL
                        br = True
                    End If
                Else
                    If Not TDMViewARA.CaptionSub = TDM_QUALITY Then
                        TDMViewARA.CaptionSub = TDM_QUALITY
                        br = True
                    End If
                End If

                ' monitorObj stays Nothing for other community types or when the monitor is
                ' missing. If only the caption changed in that case, reading TDMQuality throws and
                ' the Catch logs it, after the caption was already switched.
                If br Then TDMViewARA.TDMUpdatedData(p_communityType, monitorObj.TDMQuality.ToString)
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a fixed look to the quality bar: bar size 90, relative caption position, a
    ''' multi-colour green blend and a limit border. SetTDMView calls it whenever the row count had
    ''' to change.
    ''' </summary>
    Public Sub adjust() Implements BraveRo.Interfaces.ITDMServiceControl.adjust
        Try
            TDMViewARA.BarSize = 90
            TDMViewARA.CaptionRelativePosition = True
            TDMViewARA.Style = BraveRo.LinkQualityCtrl.eStyle.MultipleColor
            TDMViewARA.BlendColor1 = Color.LightGreen
            TDMViewARA.BlendColor2 = Color.ForestGreen
            TDMViewARA.LimitBorder = True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub updateContextMenu() Implements BraveRo.Interfaces.ITDMServiceControl.updateContextMenu
    End Sub

    Public Sub UpdatePorts() Implements BraveRo.Interfaces.ITDMServiceControl.UpdatePorts
    End Sub

    ''' <summary>
    ''' Both accessors throw, so callers must not use this property with this control.
    ''' </summary>
    Public Property CountersCurrentMode As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.CountersCurrentMode
        Get
            Throw New Exception("Not implemented in WL1000.")
        End Get
        Set(ByVal Value As Boolean)
            Throw New Exception("Not implemented in WL1000.")
        End Set
    End Property

    ''' <summary>
    ''' The Shadows properties from here through Visible expose the inherited Control members
    ''' through the interface by forwarding to MyBase, adding no behaviour.
    ''' </summary>
    Public Shadows Property Anchor As System.Windows.Forms.AnchorStyles Implements BraveRo.Interfaces.ITDMServiceControl.Anchor
        Get
            Return MyBase.Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    Public ReadOnly Property Control As System.Windows.Forms.Control Implements BraveRo.Interfaces.ITDMServiceControl.Control
        Get
            ' The control itself is returned, so callers can host it as a plain Control.
            Return Me
        End Get
    End Property

    Public Shadows Property Height As Integer Implements BraveRo.Interfaces.ITDMServiceControl.Height
        Get
            Return MyBase.Height
        End Get
        Set(ByVal value As Integer)
            MyBase.Height = value
        End Set
    End Property

    Public Shadows Property Location As System.Drawing.Point Implements BraveRo.Interfaces.ITDMServiceControl.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As System.Drawing.Point)
            MyBase.Location = value
        End Set
    End Property

    Public Shadows Property Name As String Implements BraveRo.Interfaces.ITDMServiceControl.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public Shadows Property Size As System.Drawing.Size Implements BraveRo.Interfaces.ITDMServiceControl.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.Size = value
        End Set
    End Property

    Public Shadows Property TabIndex As Integer Implements BraveRo.Interfaces.ITDMServiceControl.TabIndex
        Get
            Return MyBase.TabIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property

    Public Shadows Property Top As Integer Implements BraveRo.Interfaces.ITDMServiceControl.Top
        Get
            Return MyBase.Top
        End Get
        Set(ByVal value As Integer)
            MyBase.Top = value
        End Set
    End Property

    Public Shadows Property Visible As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Property MonitorEnabled As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.MonitorEnabled
        Get
            ' Forwards to the quality bar's own MonitorEnabled.
            Return TDMViewARA.MonitorEnabled
        End Get
        Set(ByVal value As Boolean)
            TDMViewARA.MonitorEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports only the quality bar. The setter shows or hides both the quality bar and
    ''' TDMView, then sizes TDMView's rows to MaximalMountedTrunks; it is the only caller of
    ''' SetTDMView in this class.
    ''' </summary>
    Public Property VisibleTDMViewAra() As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.VisibleTDMViewAra
        Get
            Return TDMViewARA.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.TDMViewARA.Visible = value
            Me.TDMView.Visible = value
            SetTDMView(Link.LinkManager.MaximalMountedTrunks)
        End Set
    End Property

    ''' <summary>
    ''' Runs the Dispose(Boolean) overload, then the base Dispose with the control's Disposing flag.
    ''' The base call sits in Finally so it happens even if the overload throws.
    ''' </summary>
    Protected Overloads Sub Dispose() Implements BraveRo.Interfaces.ITDMServiceControl.Dispose
        Try
            Dispose(True)
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a quality value must be pushed. The result is True when the shown text
    ''' differs from the value, when an empty cell meets a non-zero value, or when the cached
    ''' CurrentValue differs; on True the cache takes the new value. Example: cache -1, empty cell
    ''' and quality 0 give True only through the cache test, after which the cache is 0. An
    ''' exception is logged and the function returns False.
    ''' </summary>
    Private Function CompareTDMValues(ByRef CurrentValue As Integer, _
                                ByVal CurrentDisplayedString As String, _
                                ByVal TDMQuality As Integer) As Boolean
        Try
            Dim br As Boolean = False
            ' An empty cell counts as 0, so a zero value by itself does not force an update.
            If Not CurrentDisplayedString = "" Then
                If Not TDMQuality.ToString = CurrentDisplayedString Then br = True
            Else
                If Not TDMQuality = 0 Then br = True
            End If

            If Not CurrentValue = TDMQuality Then br = True
            If br Then
                CurrentValue = TDMQuality
            End If
            Return br
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    'Set visible TDM view depending on the max mounted trunks number
    Private Sub SetTDMView(ByVal p_numberOfTrunks As Integer)
        ' Every trunk takes two rows, status then drops, so the requested row count is twice the
        ' trunk number.
        Dim CurrentNumberOfTrunks As Integer = TDMView.Items.Count
        Dim RequestedNumberOfTrunks As Integer = p_numberOfTrunks * 2
        Dim Font As Font = TDMView.Font
        Dim ForeColor As Color = SystemColors.WindowText
        Dim BackColor As Color = SystemColors.Control
        Dim BackColorAlternative As Color = System.Drawing.Color.Empty
        Dim ConnectionColor As Color = SystemColors.WindowText
        Dim FirstItem As ListViewItem
        Dim LastItem As ListViewItem
        Try
            ' A negative count builds nothing. Exit Sub still runs the Finally, which calls adjust
            ' because the counts differ.
            If p_numberOfTrunks < 0 Then Exit Sub
            'If current monitoring number is bigger than requested
            If CurrentNumberOfTrunks > RequestedNumberOfTrunks Then
                'Remove unnecessary rows
                For i As Integer = 1 To (Math.Min(CurrentNumberOfTrunks - RequestedNumberOfTrunks, TDMView.Items.Count))

                    ' Surplus rows come off the end, so the lower trunks keep their rows and
                    ' values; Math.Min keeps the loop within the rows that exist.
                    TDMView.Items.RemoveAt(TDMView.Items.Count - 1)

                Next i
                'Adjust the control size to exact fit
                If TDMView.Items.Count > 0 Then
                    ' The height fits the rows plus a fifth of a row. With 17-pixel rows and 4
                    ' rows, 17 × 4.2 = 71.4, which is stored as 71.
                    TDMView.Height = TDMView.Items(0).Bounds.Height * (TDMView.Items.Count + 0.2)
                End If

                Exit Sub
            End If
            'If current monitoring number is less than requested
            If CurrentNumberOfTrunks < RequestedNumberOfTrunks Then
                ' Rows are added only for the trunks missing at the end, chosen by the target
                ' count and by how many rows are missing. Example: growing from one to three
                ' trunks misses 4 rows, so Case 3 / Case 4 adds the rows for trunks 2 and 3. Pairs
                ' not listed, including targets above 4, add nothing.
                Select Case p_numberOfTrunks
                    Case 1
                        FirstItem = New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_1Trunk, "", ""},  _
                                      -1, ForeColor, BackColor, Font)
                        LastItem = New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                     -1, ForeColor, BackColor, Font)
                        ' Turning off item style lets each sub-item keep its own colours, which
                        ' StatusLine and Color_ListView set per cell.
                        FirstItem.UseItemStyleForSubItems = False
                        LastItem.UseItemStyleForSubItems = False
                        TDMView.Items.AddRange(New ListViewItem() {FirstItem, LastItem})
                    Case 2
                        Select Case RequestedNumberOfTrunks - CurrentNumberOfTrunks
                            Case 2 'Add last drop items
                                FirstItem = New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                       -1, ForeColor, BackColor, Font)
                                LastItem = New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                      -1, ForeColor, BackColor, Font)
                                FirstItem.UseItemStyleForSubItems = False
                                LastItem.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem, LastItem})
                            Case 4
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_1Trunk, "", ""},  _
                                           -1, ForeColor, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, ForeColor, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                           -1, ForeColor, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, ForeColor, BackColor, Font)

                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem2, LastItem2, FirstItem3, LastItem3})
                        End Select
                    Case 3
                        Select Case RequestedNumberOfTrunks - CurrentNumberOfTrunks
                            Case 2 'Add last drop items
                                FirstItem = New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                      -1, BackColorAlternative, BackColor, Font)
                                LastItem = New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                     -1, BackColorAlternative, BackColor, Font)
                                FirstItem.UseItemStyleForSubItems = False
                                LastItem.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem, LastItem})
                            Case 4
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                          -1, ForeColor, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, ForeColor, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                           -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                    -1, BackColorAlternative, BackColor, Font)

                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem2, LastItem2, FirstItem3, LastItem3})
                            Case 6
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_1Trunk, "", ""},  _
                                           -1, ForeColor, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, ForeColor, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                           -1, ForeColor, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, ForeColor, BackColor, Font)
                                Dim FirstItem4 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                          -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem4 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                       -1, BackColorAlternative, BackColor, Font)

                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                FirstItem4.UseItemStyleForSubItems = False
                                LastItem4.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem2, LastItem2, FirstItem3, LastItem3, FirstItem4, LastItem4})
                        End Select
                    Case 4
                        Select Case RequestedNumberOfTrunks - CurrentNumberOfTrunks
                            Case 2 'Add last drop items
                                FirstItem = New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_4Trunk, "", ""},  _
                                         -1, BackColorAlternative, BackColor, Font)
                                LastItem = New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                      -1, BackColorAlternative, BackColor, Font)
                                FirstItem.UseItemStyleForSubItems = False
                                LastItem.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem, LastItem})
                            Case 4
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                          -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, BackColorAlternative, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_4Trunk, "", ""},  _
                                                                                           -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, BackColorAlternative, BackColor, Font)
                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem2, LastItem2, FirstItem3, LastItem3})
                            Case 6
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                          -1, ForeColor, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, ForeColor, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                                 -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                       -1, BackColorAlternative, BackColor, Font)
                                Dim FirstItem4 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_4Trunk, "", ""},  _
                                                                                         -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem4 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, BackColorAlternative, BackColor, Font)
                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                FirstItem4.UseItemStyleForSubItems = False
                                LastItem4.UseItemStyleForSubItems = False

                                TDMView.Items.AddRange(New ListViewItem() {FirstItem2, LastItem2, FirstItem3, LastItem3, FirstItem4, LastItem4})
                            Case 8
                                ' Building all four trunks from an empty list uses
                                ' ConnectionColor, which is also WindowText, for the first two
                                ' trunks.
                                Dim FirstItem1 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_1Trunk, "", ""},  _
                                           -1, ConnectionColor, BackColor, Font)
                                Dim LastItem1 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                         -1, ConnectionColor, BackColor, Font)
                                Dim FirstItem2 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_2Trunk, "", ""},  _
                                                                                                  -1, ConnectionColor, BackColor, Font)
                                Dim LastItem2 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, ConnectionColor, BackColor, Font)
                                Dim FirstItem3 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_3Trunk, "", ""},  _
                                                                 -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem3 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                       -1, BackColorAlternative, BackColor, Font)
                                Dim FirstItem4 As New ListViewItem(New String() {"", GlobalResource.frmPerformanceMonitorMsg_4Trunk, "", ""},  _
                                                                                                         -1, BackColorAlternative, BackColor, Font)
                                Dim LastItem4 As New ListViewItem(New String() {"", Chr(32) & GlobalResource.ctlTDMService1800Txt_lblErrors, "", ""},  _
                                        -1, BackColorAlternative, BackColor, Font)
                                FirstItem1.UseItemStyleForSubItems = False
                                LastItem1.UseItemStyleForSubItems = False
                                FirstItem2.UseItemStyleForSubItems = False
                                LastItem2.UseItemStyleForSubItems = False
                                FirstItem3.UseItemStyleForSubItems = False
                                LastItem3.UseItemStyleForSubItems = False
                                FirstItem4.UseItemStyleForSubItems = False
                                LastItem4.UseItemStyleForSubItems = False
                                TDMView.Items.AddRange(New ListViewItem() {FirstItem1, LastItem1, FirstItem2, LastItem2, FirstItem3, LastItem3, FirstItem4, LastItem4})
                        End Select
                End Select
                ' New rows get the window colour in the side columns, while columns 0 and 1 keep
                ' the colours they were created with.
                Color_ListView(TDMView, SystemColors.Window)

                'Adjust the control size to exact fit
                If TDMView.Items.Count > 0 Then
                    TDMView.Height = TDMView.Items(0).Bounds.Height * (TDMView.Items.Count + 0.2)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Any change in row count, including the shrink path's early exit, re-applies the
            ' quality bar's look.
            If CurrentNumberOfTrunks <> RequestedNumberOfTrunks Then adjust()
        End Try
    End Sub

    ''' <summary>
    ''' True only when both agent versions share the TDMBackup feature, the local monitor has a
    ''' backup state at index 1, and both IDUs are of type IDUPlusModemE1_1_0. Any exception is
    ''' logged and read as False. The property is re-evaluated on every read, several times per
    ''' setLineStatuses call.
    ''' </summary>
    Private ReadOnly Property TDMBackupSupported As Boolean
        Get
            Try
                Dim features As CProductID.Features
                If _
                 Link.LocalProductId.CommonSupportedFeatures _
                 (Link.LocalProductId.AgentVersion, Link.RemoteProductId.AgentVersion, _
                  features) AndAlso _
                 features.TDMBackup Then
                    If Not Link.LocalMonitor Is Nothing AndAlso Not Link.LocalMonitor.TDMBackupState(1) Is Nothing _
                        AndAlso Not Link.LocalSiteReflector.IDUObj Is Nothing AndAlso Link.LocalSiteReflector.IDUObj.Type = BLConsts.eIDUType.IDUPlusModemE1_1_0 _
                        AndAlso Not Link.RemoteSiteReflector.IDUObj Is Nothing AndAlso Link.RemoteSiteReflector.IDUObj.Type = BLConsts.eIDUType.IDUPlusModemE1_1_0 Then
                        Return True
                    End If
                End If
                Return False
            Catch ex As Exception
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns True when backup is supported. Otherwise it hides the backup view and labels if they
    ''' are shown, fits the panel to end 10 pixels below TDMView, and returns False. An exception is
    ''' logged and also yields False.
    ''' </summary>
    Private Function TDMUpdateViews() As Boolean
        Try
            If TDMBackupSupported Then
                Return True
            End If

            If TDMViewExternal.Visible Then
                TDMViewExternal.Visible = False
                lblgTDMExternal.Visible = False
                lblTDMBackupActive.Visible = False
            End If

            ' The panel height is assigned only when it differs, so repeated refreshes do not redo
            ' the layout.
            If Not pnlTDM.Height = TDMView.Top + TDMView.Height + 10 Then
                pnlTDM.Height = TDMView.Top + TDMView.Height + 10
            End If
            Return False
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Drives the backup presentation from the local monitor's backup state at index 1. This covers
    ''' the active-link label, the one-row external view and its position, and which of the two
    ''' headers and views looks active.
    ''' </summary>
    Private Function TDMBackupUpdate() As Boolean

        '    update Backup TDM external view and active TDM link indication by the IDU responses (Local Request)

        Try
            Dim lobj_backupTDMState As CTDMBackupState = Link.LocalMonitor.TDMBackupState(1)

            If Not lobj_backupTDMState Is Nothing Then

                ' The label text is rewritten only when it changed, but the label is shown on
                ' every call that has a state.
                If Not lblTDMBackupActive.Text = lobj_backupTDMState.TDMBackupCurrentActiveLinkDisplayValue Then

                    lblTDMBackupActive.Text = lobj_backupTDMState.TDMBackupCurrentActiveLinkDisplayValue

                End If
                lblTDMBackupActive.Visible = True

                ' Layout and colours are redone when the active link changed, when the external
                ' header sits above TDMView's bottom edge, or when the external view is hidden.
                If m_currentTDMActiveLink <> lobj_backupTDMState.TDMBackupCurrentActiveLink OrElse lblgTDMExternal.Top < TDMView.Top + TDMView.Height OrElse Not TDMViewExternal.Visible Then

                    'Active link was changed
                    m_currentTDMActiveLink = lobj_backupTDMState.TDMBackupCurrentActiveLink

                    'Add External Items
                    If Not TDMViewExternal.Visible Then

                        TDMView.Visible = True
                        TDMViewExternal.Visible = True
                        lblgTDMExternal.Visible = True

                        ' The single line-state row is created only once. StatusLine later fills
                        ' its columns 2 and 3 with RelativePosition 1.
                        If TDMViewExternal.Items.Count = 0 Then
                            Dim Item As New ListViewItem(New String() {"", GlobalResource.ctlTDMService1000Msg_LineState _
                                                         , "", ""}, -1, SystemColors.WindowText, SystemColors.Control, TDMViewExternal.Font)

                            Item.UseItemStyleForSubItems = False
                            TDMViewExternal.Items.AddRange(New ListViewItem() {Item})
                            Color_ListView(TDMViewExternal, SystemColors.Window)
                            TDMViewExternal.Height = TDMViewExternal.Items(0).Bounds.Height * (TDMViewExternal.Items.Count + 0.2)

                        End If
                    End If

                    ' The external header goes 10 pixels below TDMView, and the external view
                    ' directly below the header.
                    If Not lblgTDMExternal.Top = TDMView.Top + TDMView.Height + 10 Then
                        lblgTDMExternal.Top = TDMView.Top + TDMView.Height + 10
                        TDMViewExternal.Top = lblgTDMExternal.Top + lblgTDMExternal.Height

                    End If

                    ' The panel ends 2 pixels below the external view.
                    If Not pnlTDM.Height = TDMViewExternal.Top + TDMViewExternal.Height + 2 Then
                        pnlTDM.Height = TDMViewExternal.Top + TDMViewExternal.Height + 2
                    End If

                    'Change Appearance
                    If m_currentTDMActiveLink = CTDMBackupState.eTDMBackupCurrentActiveLinks.eAirLinkIsActive Then

                        'Jump the BACKUP label to regular view
                        jumpTDMBackLabelFromExternalToRegular(True)

                        'Default Appearance
                        lblTDM.ForeColor = SystemColors.HighlightText
                        lblgTDM.BackColor = SystemColors.Highlight
                        lblgTDM.BackColorDark = SystemColors.Highlight
                        lblgTDM.BackColorLight = SystemColors.InactiveCaption

                        'Un-Active Appearance
                        lblTDMExternal.ForeColor = SystemColors.ControlDark
                        lblgTDMExternal.BackColor = SystemColors.ControlLight
                        lblgTDMExternal.BackColorDark = SystemColors.GrayText
                        lblgTDMExternal.BackColorLight = SystemColors.ControlLightLight

                        'Color list view controls
                        Color_ListView(TDMViewExternal, SystemColors.ControlLight)
                        ' With the air link active, TDMView's side columns get the window colour
                        ' and the backup row gets the dimmed control colour.
                        Color_ListView(TDMView, SystemColors.Window)

                        'Enable ARA control
                        TDMViewARA.Enabled = True

                    ElseIf m_currentTDMActiveLink = CTDMBackupState.eTDMBackupCurrentActiveLinks.eExternalLinkIsActive Then

                        ' With the external link active, the backup label moves to the external
                        ' header and the external view gets the highlighted look. TDMView is
                        ' dimmed and the quality bar is disabled.
                        jumpTDMBackLabelFromExternalToRegular(False)

                        'Regular Dimmed Appearance
                        lblTDMExternal.ForeColor = SystemColors.HighlightText
                        lblgTDMExternal.BackColor = SystemColors.Highlight
                        lblgTDMExternal.BackColorDark = SystemColors.Highlight
                        lblgTDMExternal.BackColorLight = SystemColors.InactiveCaption

                        'Active Appearance
                        lblTDM.ForeColor = SystemColors.ControlDark
                        lblgTDM.BackColor = SystemColors.ControlLight
                        lblgTDM.BackColorDark = SystemColors.GrayText
                        lblgTDM.BackColorLight = SystemColors.ControlLightLight

                        'Color list view controls
                        Color_ListView(TDMViewExternal, SystemColors.Window)
                        Color_ListView(TDMView, SystemColors.ControlLight)

                        'Disable ARA control
                        TDMViewARA.Enabled = False

                    Else


                        ' For any other reported link, both headers and views are dimmed and the
                        ' quality bar is disabled, with the backup label kept on the external
                        ' header.
                        jumpTDMBackLabelFromExternalToRegular(False)

                        'Un-Active Appearance
                        lblTDMExternal.ForeColor = SystemColors.HighlightText
                        lblgTDMExternal.BackColor = SystemColors.ControlLight
                        lblgTDMExternal.BackColorDark = SystemColors.GrayText
                        lblgTDMExternal.BackColorLight = SystemColors.ControlLightLight

                        lblTDM.ForeColor = SystemColors.ControlDark
                        lblgTDM.BackColor = SystemColors.ControlLight
                        lblgTDM.BackColorDark = SystemColors.GrayText
                        lblgTDM.BackColorLight = SystemColors.ControlLightLight

                        'Color list view controls
                        Color_ListView(TDMViewExternal, SystemColors.ControlLight)
                        Color_ListView(TDMView, SystemColors.ControlLight)

                        'Disable ARA control
                        TDMViewARA.Enabled = False

                    End If
                End If

            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Moves the active-link label into the header of the active view: TDMView's header when
    ''' p_tdmActive, otherwise the external one. The header's own caption label is removed and
    ''' re-added after it. This places the moved label before the caption in the Controls
    ''' collection, which Windows Forms draws on top.
    ''' </summary>
    Private Sub jumpTDMBackLabelFromExternalToRegular(ByVal p_tdmActive As Boolean)
        Try
            If p_tdmActive Then
                lblgTDMExternal.Controls.Remove(lblTDMBackupActive)
                lblgTDM.Controls.Remove(lblTDM)
                lblgTDM.Controls.Add(lblTDMBackupActive)
                lblgTDM.Controls.Add(lblTDM)
            Else
                lblgTDM.Controls.Remove(lblTDMBackupActive)
                lblgTDMExternal.Controls.Remove(lblTDMExternal)
                lblgTDMExternal.Controls.Add(lblTDMBackupActive)
                lblgTDMExternal.Controls.Add(lblTDMExternal)
            End If
            lblTDMBackupActive.Visible = True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region "Line Status"

    ''' <summary>
    ''' Merges the local and remote states by summing the two values and matching the sum. LOS takes
    ''' precedence, then AIS, then loopback, then no alarm; lsNone paired with any state yields that
    ''' state. Every pair of defined values is matched, and an exception returns Nothing, which is
    ''' lsNone.
    ''' </summary>
    Private Function LineStatusTotal(ByVal lsLocal As LineStatus, ByVal lsRemote As LineStatus) As LineStatus
        Try
            Select Case CType(lsLocal + lsRemote, LineStatus)
                Case LineStatus.lsNone
                    Return LineStatus.lsNone
                Case LineStatus.lsNoAlarm
                    Return LineStatus.lsNoAlarm
                Case LineStatus.lsAIS
                    Return LineStatus.lsAIS
                Case LineStatus.lsAIS + LineStatus.lsAIS
                    Return LineStatus.lsAIS
                Case LineStatus.lsLOS
                    Return LineStatus.lsLOS
                ' The sum 128 is shared by LOS on both sides and by loopback paired with lsNone,
                ' so the local value decides. A local LOS means both sides are LOS; anything else
                ' means one side is in loopback and the other is 0.
                Case LineStatus.lsLOS + LineStatus.lsLOS
                    If lsLocal = LineStatus.lsLOS Then
                        Return LineStatus.lsLOS
                    Else
                        Return LineStatus.lsLoopBack
                    End If
                Case LineStatus.lsNoAlarm + LineStatus.lsNoAlarm
                    Return LineStatus.lsNoAlarm
                Case LineStatus.lsAIS + LineStatus.lsNoAlarm
                    Return LineStatus.lsAIS
                Case LineStatus.lsLOS + LineStatus.lsNoAlarm
                    Return LineStatus.lsLOS
                Case LineStatus.lsLoopBack + LineStatus.lsNoAlarm
                    Return LineStatus.lsLoopBack
                Case LineStatus.lsAIS + LineStatus.lsLOS
                    Return LineStatus.lsLOS
                Case LineStatus.lsLOS + LineStatus.lsLoopBack
                    Return LineStatus.lsLOS
                Case LineStatus.lsAIS + LineStatus.lsLoopBack
                    Return LineStatus.lsAIS
                Case LineStatus.lsLoopBack + LineStatus.lsLoopBack
                    Return LineStatus.lsLoopBack
            End Select
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps the merged state to an image index: 0 none, 1 no alarm, 2 for both AIS and LOS, 3
    ''' loopback. Example: local AIS (8) with remote no alarm (1) sums to 9, merges to AIS and shows
    ''' image 2.
    ''' </summary>
    Private Function LineStatusIcon(ByVal lsLocal As LineStatus, ByVal lsRemote As LineStatus) As Integer
        Select Case LineStatusTotal(lsLocal, lsRemote)
            Case LineStatus.lsNone
                Return 0
            Case LineStatus.lsNoAlarm
                Return 1
            Case LineStatus.lsAIS
                Return 2
            Case LineStatus.lsLOS
                Return 2
            Case LineStatus.lsLoopBack
                Return 3
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Cell text for a decoded state. lsNone and unknown values read as "--", the same text
    ''' StatusLine writes for an unavailable reading.
    ''' </summary>
    Private Function LineStatusDescription(ByVal ls As LineStatus) As String
        Select Case ls
            Case LineStatus.lsNone
                Return "--"
            Case LineStatus.lsNoAlarm
                Return GlobalResource.frmOptionsMsg_Normal
            Case LineStatus.lsAIS
                Return GlobalResource.ctlTDMService1000Msg_AIS
            Case LineStatus.lsLOS
                Return GlobalResource.ctlTDMService1000Msg_LOS
            Case LineStatus.lsLoopBack
                Return GlobalResource.frmLoopback2000Title
            Case Else
                Return "--"
        End Select
    End Function

    ''' <summary>
    ''' Cell fore colour: green for no alarm, orange for loopback, and red for everything else,
    ''' including lsNone.
    ''' </summary>
    Private Function LineStatusColor(ByVal ls As LineStatus) As Color
        Select Case ls
            Case LineStatus.lsNone
                Return Color.Red
            Case LineStatus.lsNoAlarm
                Return Color.Green
            Case LineStatus.lsAIS
                Return Color.Red
            Case LineStatus.lsLOS
                Return Color.Red
            Case LineStatus.lsLoopBack
                Return Color.Orange
            Case Else
                Return Color.Red
        End Select
    End Function

#End Region

    Private Sub TDMView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDMView.SelectedIndexChanged
        ' The selection is cleared as soon as it is made, so rows never stay highlighted; the
        ' external view does the same below.
        Me.TDMView.SelectedItems.Clear()
    End Sub

    Private Sub TDMViewExternal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDMViewExternal.SelectedIndexChanged
        Me.TDMViewExternal.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Sets the list view's own background to the control colour and paints only the side columns
    ''' (sub-items from index 2) with p_color, leaving columns 0 and 1 with their item colours. This
    ''' relies on UseItemStyleForSubItems being False on each item.
    ''' </summary>
    Private Sub Color_ListView(ByVal p_listview As System.Windows.Forms.ListView, ByVal p_color As Color)
        Try
            p_listview.BackColor = SystemColors.Control
            For Each item As ListViewItem In p_listview.Items
                For i As Integer = 2 To item.SubItems.Count - 1
                    item.SubItems(i).BackColor = p_color
                Next i
            Next item
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes one raw status code into a trunk's status row and records the decoded state for the
    ''' icons. Returns True when a state was recorded, and False for an unavailable reading, an
    ''' empty list or an error.
    ''' </summary>
    Private Function StatusLine(ByVal Val As Integer, ByVal Index As Integer, _
 ByRef LvwTDM As ListViewFixedHeaders, _
        ByVal iLocal As Integer, Optional ByVal RelativePosition As Integer = 0) As Boolean
        Try


            'Update Image Line Status
            If LvwTDM.Items.Count > 0 Then

                ' The row is 2 × (Index - RelativePosition). Trunk 2 in TDMView is row 4, while
                ' the backup line (Index 1, RelativePosition 1) is row 0 of the external view.
                Dim LvSubItem As ListViewItem.ListViewSubItem = LvwTDM.Items(2 * (Index - RelativePosition)).SubItems(iLocal)

                ' -1 marks an unavailable reading: the cell shows "--", its colour is left as it
                ' was, and the stored state keeps its previous value.
                If Val = -1 Then

                    LvSubItem.Text = "--"
                    Return False

                End If

                Dim ls As LineStatus = LineStatus.lsNone
                ' A code equal to a LineStatus value is taken as is, &H100 also means loopback,
                ' and any other code becomes lsNone. Example: 64 gives LOS in red, 256 gives
                ' loopback in orange, and 5 gives "--" in red.
                If [Enum].IsDefined(GetType(LineStatus), Val) Then

                    ls = Val

                ElseIf Val = &H100 Then
                    ls = LineStatus.lsLoopBack
                End If

                ' Column 2 writes the local array and column 3 the remote one; any other column
                ' records nothing. Index must stay below 5 to fit these arrays.
                Select Case iLocal
                    Case 2
                        m_localLineStatus(Index) = ls
                    Case 3
                        m_remoteLineStatus(Index) = ls
                End Select

                ' Text and colour are rewritten together, and only when the text differs from what
                ' the cell shows.
                If Not LvSubItem.Text.Equals(LineStatusDescription(ls)) Then

                    LvSubItem.ForeColor = LineStatusColor(ls)
                    LvSubItem.Text = LineStatusDescription(ls)
                End If
                Return True
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

End Class
