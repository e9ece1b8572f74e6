' A user control that shows a radio link's received signal strength and, in Normal mode, its link
' quality, as owner-drawn bars in a list view with a label column and local and remote value
' columns. Monitor data from Link.LinkManager arrives in DeviceMonitorDataUpdated, which stores
' the received power as text in m_Data and passes frame counts to two CPER accumulators; their
' Changed events turn averages into quality scores through Per2Bar. RefreshAllData copies m_Data
' into the list cells and invalidates the view, and RadioView_DrawItem parses each cell's text
' back into a bar, a value, an icon or a status message. StartMonitor must run to subscribe the
' handlers and clear m_Stopped; StopMonitor detaches them and blanks the cells, and link
' transitions set the affected values to "--".
Imports System.Drawing.Drawing2D
Imports System.Resources
Imports BraveRo.UIMethods
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxCommonCS


Public Class RadioViewCtrl

#Region "Consts"

    Private Const DEFAULTPERIOD As Integer = 1000

#End Region

#Region "Types"

    ''' <summary>
    ''' Latest values for each side, kept as display text. RefreshAllData copies them into the list
    ''' cells, and it never writes an empty string, so empty here means there is no new value.
    ''' </summary>
    Private Structure Data
        Public RSSLocal As String
        Public RSSRemote As String
        Public QualityLocal As String
        Public QualityRemote As String
    End Structure

    ''' <summary>
    ''' Chooses which rows AddItems builds: None builds no rows, Minimal builds only the
    ''' signal-strength row, and Normal builds the signal-strength row plus a link-quality row and
    ''' also wires the two CPER accumulators.
    ''' </summary>
    Public Enum eType
        None = -1
        Normal
        Minimal
    End Enum

#End Region

    Private m_percentageFormat As StringFormat
    Private m_Resize As Boolean = False
    Private m_Refine As Boolean = True

    ''' <summary>
    ''' Gates only the quality values written by the LQ Changed handlers; received-power values are
    ''' stored whether or not this flag is set.
    ''' </summary>
    Private m_bRefreshData As Boolean = True
    ''' <summary>
    ''' Starts True, so incoming monitor data is ignored until StartMonitor clears it.
    ''' </summary>
    Private m_Stopped As Boolean = True

    Private m_RedBrush As SolidBrush
    ''' <summary>
    ''' Red at 0, yellow held from 0.35 to 0.5, and green at 1; this blend colours the link-quality
    ''' bar from left to right.
    ''' </summary>
    Private m_lbColors As ColorBlend

    ''' <summary>
    ''' Rebuilt on every draw of the signal-strength bar, because its gradient has to span the bar's
    ''' current width.
    ''' </summary>
    Private m_fillBrushRSS As LinearGradientBrush
    ''' <summary>
    ''' Two link-quality brushes, one for each value column, indexed by the draw loop counter. Each
    ''' is created once, from the first bounds it is drawn into, and then reused.
    ''' </summary>
    Private m_fillBrushLQ(1) As LinearGradientBrush

    Private m_Icon As Icon

    ''' <summary>
    ''' Scratch state shared by the steps of RadioView_DrawItem and overwritten on each pass; only
    ''' m_percentageValue carries over, when the next cell's text fails to parse.
    ''' </summary>
    Private m_percentageBounds As Rectangle
    Private m_fillToBounds As Rectangle
    Private m_percentageText As String
    Private m_percentageValue As Integer
    Private m_StartBarColor As Color = Color.Transparent
    Private m_BarColor As Color = Color.LightGreen
    Private m_BadResults As Boolean

    ''' <summary>
    ''' Height of the last drawn row; it stays zero until the first row is drawn.
    ''' </summary>
    Private m_ItemHeight As Integer

    Private m_textFormat As StringFormat
    Private m_textBrush As Brush
    Private m_SolidBrush1 As SolidBrush
    Private m_SolidBrush2 As SolidBrush

    Private m_Data As Data

    ''' <summary>
    ''' Frame-count accumulators for each side. They are created on demand by pLocalLQ, pRemoteLQ or
    ''' StartMonitor, and in Normal mode their Changed events feed the quality row.
    ''' </summary>
    Private WithEvents LocalLQ As WmuxSnmpMng.CPER
    Private WithEvents RemoteLQ As WmuxSnmpMng.CPER
    Private m_LocalIntegrityLQ As Integer = 0
    Private m_RemoteIntegrityLQ As Integer = 0

    Private m_type As eType = eType.None
    ''' <summary>
    ''' Bar height as a percentage of the row height, measured up from the row's bottom edge;
    ''' m_BarSizeW is the bar width as a percentage of one third of the row width.
    ''' </summary>
    Private m_BarSize As Integer = 40
    Private m_BarSizeW As Double = 95

    Private m_LimitBorder As Boolean = False
    Private m_LimitColor As Color = Color.ForestGreen
    Private m_wizard As Boolean = False
    Private m_disposed As Boolean = False

#Region "Events"

    ''' <summary>
    ''' Raised after a quality update with the signal and quality cell texts of the side that
    ''' changed, and bLocal to say which side it was.
    ''' </summary>
    Public Event RadioViewChanged(ByVal FirstRowValue As String, ByVal SecondRowValue As String, ByVal bLocal As Boolean)

    ''' <summary>
    ''' Existing subscriptions are removed first, so calling StartMonitor twice does not attach a
    ''' handler twice and deliver each update twice. The CPER handlers are attached only in Normal
    ''' mode, while the link manager handlers are attached in every mode.
    ''' </summary>
    Private Sub AddEvents()
        Try
            RemoveEvents()

            If m_type = eType.Normal Then
                If Not RemoteLQ Is Nothing Then
                    AddHandler RemoteLQ.Changed, AddressOf RemoteLQ_Changed
                End If

                If Not LocalLQ Is Nothing Then
                    AddHandler LocalLQ.Changed, AddressOf LocalLQ_Changed
                End If
            End If

            ' The state machine is reached through LinkManager, so both subscriptions are made
            ' only when LinkManager is set.
            If Not Link.LinkManager Is Nothing Then
                AddHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
                AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches all handlers whatever the current type. RemoveHandler for a delegate that was never
    ''' attached has no effect, so this can run before any AddEvents.
    ''' </summary>
    Private Sub RemoveEvents()
        If Not RemoteLQ Is Nothing Then
            RemoveHandler RemoteLQ.Changed, AddressOf RemoteLQ_Changed
        End If

        If Not LocalLQ Is Nothing Then
            RemoveHandler LocalLQ.Changed, AddressOf LocalLQ_Changed
        End If

        If Not Link.LinkManager Is Nothing Then
            RemoveHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
            RemoveHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
        End If
    End Sub

#End Region

#Region "Properties"

    Public Property LimitBorder() As Boolean
        Get
            Return m_LimitBorder
        End Get
        Set(ByVal Value As Boolean)
            m_LimitBorder = Value
        End Set
    End Property

    Public Property LimitColor() As Color
        Get
            Return m_LimitColor
        End Get
        Set(ByVal Value As Color)
            m_LimitColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes the first row's label text; with no rows the getter returns an empty string
    ''' and the setter does nothing.
    ''' </summary>
    Public Property CaptionSub() As String
        Get
            If Me.RadioView.Items.Count > 0 Then
                Return Me.RadioView.Items(0).Text
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal Value As String)
            If Me.RadioView.Items.Count > 0 Then
                Me.RadioView.Items(0).Text = Value
            End If
        End Set
    End Property

    Public Property BarSize() As Integer
        Get
            Return m_BarSize
        End Get
        Set(ByVal Value As Integer)
            m_BarSize = Value
        End Set
    End Property

    Public Property BarSizeW() As Double
        Get
            Return m_BarSizeW
        End Get
        Set(ByVal Value As Double)
            m_BarSizeW = Value
        End Set
    End Property

    Public Property StartBarColor() As Color
        Get
            Return m_StartBarColor
        End Get
        Set(ByVal Value As Color)
            m_StartBarColor = Value
        End Set
    End Property

    Public Property BarColor() As Color
        Get
            Return m_BarColor
        End Get
        Set(ByVal Value As Color)
            m_BarColor = Value
        End Set
    End Property


    ''' <summary>
    ''' A new type rebuilds the rows and reruns the resize logic, so the control height follows the
    ''' new row count; setting the current value again does nothing.
    ''' </summary>
    Public Property Type() As eType
        Get
            Return m_type
        End Get
        Set(ByVal Value As eType)
            Try
                If Not m_type = Value Then
                    m_type = Value
                    Try
                        Call AddItems()
                        ' The resize handler is called directly with null arguments, which it does
                        ' not read.
                        Call RadioViewCtrl_Resize(Nothing, Nothing)
                    Catch ex As Exception
                        Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                    End Try
                End If
            Catch ex As Exception
                Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
        End Set
    End Property

    Public ReadOnly Property ItemHeight() As Integer
        Get
            Return m_ItemHeight
        End Get
    End Property

    Public ReadOnly Property IsStopped() As Boolean
        Get
            Return m_Stopped
        End Get
    End Property

    Public Property RefreshData() As Boolean
        Get
            Return m_bRefreshData
        End Get
        Set(ByVal Value As Boolean)
            m_bRefreshData = Value
        End Set
    End Property

    Public Property LittleFont() As Font
        Get
            Return Label1.Font
        End Get
        Set(ByVal Value As Font)
            Me.Label1.Font = Value
        End Set
    End Property

    Public Property BigFont() As Font
        Get
            Return Me.Label2.Font
        End Get
        Set(ByVal Value As Font)
            Me.Label2.Font = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridden so the inner list view follows the control's font.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            MyBase.Font = Value
            RadioView.Font = Value
        End Set
    End Property

    Public Property HeaderStyle() As ColumnHeaderStyle
        Get
            Return Me.RadioView.HeaderStyle
        End Get
        Set(ByVal value As ColumnHeaderStyle)
            Me.RadioView.HeaderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, so ctrl(i) gets or sets the width of column i of the inner list
    ''' view; an index outside the columns collection throws from that collection.
    ''' </summary>
    Default Public Property ColumnWidth(ByVal ColumnItem As Integer) As Integer
        Get
            Return Me.RadioView.Columns.Item(ColumnItem).Width
        End Get
        Set(ByVal value As Integer)
            Me.RadioView.Columns.Item(ColumnItem).Width = value
        End Set
    End Property

    Public Property AutoResize() As Boolean
        Get
            Return m_Resize
        End Get
        Set(ByVal Value As Boolean)
            m_Resize = Value
        End Set
    End Property

    Public Property ImageSize() As Size
        Get
            Return Me.ImageList1.ImageSize
        End Get
        Set(ByVal Value As Size)
            Me.ImageList1.ImageSize = Value
        End Set
    End Property

    Public Property Wizard() As Boolean
        Get
            Return m_wizard
        End Get
        Set(ByVal Value As Boolean)
            m_wizard = Value
        End Set
    End Property

    Public ReadOnly Property Items() As System.Windows.Forms.ListView.ListViewItemCollection
        Get
            Return Me.RadioView.Items
        End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub Close()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Re-reads the row titles from GlobalConsts and left-pads each one with four spaces, the same
    ''' indent AddItems uses. PadLeft to the length plus 4 always adds exactly four spaces, so "Abc"
    ''' becomes "    Abc". Normal mode indexes Items(1) and relies on AddItems having built both
    ''' rows.
    ''' </summary>
    Public Sub UpdateItemsText()

        Try
            Select Case Me.m_type
                Case eType.None
                    'nothing to do

                Case eType.Minimal
                    Me.RadioView.Items(0).Text = GlobalConsts.RssTitle
                    Me.RadioView.Items(0).Text = Me.RadioView.Items(0).Text.PadLeft(4 + Me.RadioView.Items(0).Text.Length)
                    Exit Select

                Case eType.Normal

                    Me.RadioView.Items(0).Text = GlobalConsts.RssTitle
                    Me.RadioView.Items(0).Text = Me.RadioView.Items(0).Text.PadLeft(4 + Me.RadioView.Items(0).Text.Length)

                    Me.RadioView.Items(1).Text = GlobalConsts.RadioViewQuality
                    Me.RadioView.Items(1).Text = Me.RadioView.Items(1).Text.PadLeft(4 + Me.RadioView.Items(1).Text.Length)

                    Exit Select
            End Select

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the drawing resources once, then builds rows for the current type. With the initial
    ''' type None, AddItems leaves the list empty, so the height step below runs only if rows exist.
    ''' </summary>
    Public Sub New()

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ApplyCultureToForm(Me)

            ' Add any initialization after the InitializeComponent() call.
            m_textFormat = New StringFormat()
            m_textFormat.Trimming = StringTrimming.EllipsisCharacter

            m_textBrush = New SolidBrush(Me.RadioView.ForeColor)

            m_SolidBrush1 = New SolidBrush(SystemColors.WindowText)
            m_SolidBrush2 = New SolidBrush(SystemColors.Control)
            m_percentageFormat = New StringFormat()

            m_RedBrush = New SolidBrush(Color.Red)

            ' A ColorBlend needs as many positions as colors, and the positions must start at 0
            ' and end at 1.
            m_lbColors = New ColorBlend(4)  'Creates a ColorBlend
            m_lbColors.Colors = New Color() {Color.Red, Color.Yellow, Color.Yellow, Color.Green}
            m_lbColors.Positions = New Single() {0.0F, 0.35F, 0.5F, 1.0F}

            m_Icon = BraveRo.Properties.Resources.quality_indicator_small

            Call AddItems()

            ' Turns on user painting with double buffering, so repaints triggered by Invalidate
            ' draw off-screen, and redraws the whole control on resize.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.ResizeRedraw, True)
            UpdateStyles()

            'calculate height
            If Me.RadioView.Items.Count > 0 Then
                ' List height is the row height times the row count plus one and a half; two rows
                ' 20 px high give 20 * 3.5 = 70 px.
                Me.RadioView.Height() = (Me.RadioView.Items(0).Bounds.Height * (Me.RadioView.Items.Count + 1.5))
            End If
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Blanks both value cells of every row. RadioView_DrawItem stops at an empty cell, so each row
    ''' then shows only its label until new values are pushed.
    ''' </summary>
    Private Sub ClearMonitorControls()

        Try
            For i As Integer = 0 To Me.RadioView.Items.Count() - 1
                Me.RadioView.Items(i).SubItems(1).Text = String.Empty
                Me.RadioView.Items(i).SubItems(2).Text = String.Empty
            Next
            Me.RadioView.Invalidate(True)

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "Private functions"

#Region "Private methods"

    ''' <summary>
    ''' Rebuilds the rows from scratch for the current type. Each row has three cells: the indented
    ''' title on the control background, then empty local and remote cells on the window background.
    ''' UseItemStyleForSubItems is turned off so each cell keeps its own colors and font.
    ''' </summary>
    Private Sub AddItems()
        Dim myItem As ListViewItem
        Dim myItem2 As ListViewItem
        Dim myItem3 As ListViewItem

        Try

            Me.RadioView.Items.Clear()

            Select Case Me.m_type
                Case eType.None
                    'nothing to do

                Case eType.Minimal

                    ' The four-space prefix on the title matches the padding that UpdateItemsText
                    ' applies.
                    Dim subItems As ListViewItem.ListViewSubItem() = {New ListViewItem.ListViewSubItem(Nothing, "    " & GlobalConsts.RssTitle, SystemColors.WindowText, SystemColors.Control, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte)))}
                    myItem = New ListViewItem(subItems, -1)
                    myItem.UseItemStyleForSubItems = False

                    Me.RadioView.Items.AddRange(New ListViewItem() {myItem})

                    DirectCast(Me.RadioView, ListViewFF).UpdateItem(0)

                    Exit Select

                Case eType.Normal

                    Dim subItems As ListViewItem.ListViewSubItem() = {New ListViewItem.ListViewSubItem(Nothing, "    " & GlobalConsts.RssTitle, SystemColors.WindowText, SystemColors.Control, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte)))}
                    myItem = New ListViewItem(subItems, -1)

                    subItems = {New ListViewItem.ListViewSubItem(Nothing, "    " & GlobalConsts.RadioViewQuality, SystemColors.WindowText, SystemColors.Control, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))), New ListViewItem.ListViewSubItem(Nothing, "", SystemColors.WindowText, SystemColors.Window, New Font("Tahoma", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte)))}
                    myItem2 = New ListViewItem(subItems, -1)
                    myItem.UseItemStyleForSubItems = False
                    myItem2.UseItemStyleForSubItems = False

                    Me.RadioView.Items.AddRange(New ListViewItem() {myItem, myItem2})

                    DirectCast(Me.RadioView, ListViewFF).UpdateItem(0)

                    DirectCast(Me.RadioView, ListViewFF).UpdateItem(1)

                    Exit Select

            End Select

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Puts the stored values back to their starting state. Quality becomes "-1", which the draw
    ''' code shows as the evaluating message once RefreshAllData copies it. Power becomes empty,
    ''' which RefreshAllData never writes, so the power cells keep their last text. The accumulators
    ''' are reset only in Normal mode, and the properties create them if they are missing.
    ''' </summary>
    Public Sub Reset()
        Try
            If m_type = eType.Normal Then
                pLocalLQ.Reset()
                pRemoteLQ.Reset()
            End If
            m_Data.QualityLocal = "-1"
            m_Data.QualityRemote = "-1"
            m_Data.RSSLocal = ""
            m_Data.RSSRemote = ""
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the local accumulator on first access. Assigning a WithEvents field attaches nothing
    ''' here, because this class has no Handles clauses for it and AddEvents attaches the handler
    ''' with AddHandler.
    ''' </summary>
    Public ReadOnly Property pLocalLQ() As WmuxSnmpMng.CPER
        Get
            Try
                If LocalLQ Is Nothing Then
                    LocalLQ = New WmuxSnmpMng.CPER
                End If

                Return LocalLQ
            Catch ex As Exception
                Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property pRemoteLQ() As WmuxSnmpMng.CPER
        Get
            Try
                If RemoteLQ Is Nothing Then
                    RemoteLQ = New WmuxSnmpMng.CPER
                End If
                Return RemoteLQ
            Catch ex As Exception
                Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property Active() As Boolean
        Get
            Return Not m_Stopped
        End Get
    End Property

    ''' <summary>
    ''' In Normal mode both accumulators are created before AddEvents, which skips null
    ''' accumulators. The cells are blanked and m_Stopped is cleared before subscribing, so the
    ''' first update after subscribing is not dropped.
    ''' </summary>
    Public Sub StartMonitor()
        Try
            If m_type = eType.Normal Then
                If LocalLQ Is Nothing Then
                    LocalLQ = New WmuxSnmpMng.CPER
                End If

                If RemoteLQ Is Nothing Then
                    RemoteLQ = New WmuxSnmpMng.CPER
                End If
            End If

            Call ClearMonitorControls()

            m_Stopped = False
            AddEvents()
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like StartMonitor but lets the caller supply arrays for the accumulators. An existing
    ''' accumulator receives its array through GetArr; a newly created one is only reset and the
    ''' passed array is not applied.
    ''' </summary>
    Public Sub StartMonitor(ByRef LocalArr() As WmuxSnmpMng.CPER.PER, ByRef RemoteArr() As WmuxSnmpMng.CPER.PER)

        Try
            If m_type = eType.Normal Then
                If LocalLQ Is Nothing Then
                    LocalLQ = New WmuxSnmpMng.CPER
                    LocalLQ.Reset()
                Else
                    LocalLQ.GetArr = LocalArr
                End If

                If RemoteLQ Is Nothing Then
                    RemoteLQ = New WmuxSnmpMng.CPER
                    RemoteLQ.Reset()
                Else
                    RemoteLQ.GetArr = RemoteArr
                End If
            End If

            Call ClearMonitorControls()

            m_Stopped = False
            AddEvents()
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handlers are detached first; updates already queued through BeginInvoke are still dropped by
    ''' the IsStopped check in DeviceMonitorDataUpdated. bForceReset also returns the stored values
    ''' and the accumulators to their starting state. m_Stopped is set before the cells are blanked,
    ''' and RefreshAllData skips invalidation while stopped.
    ''' </summary>
    Public Sub StopMonitor(Optional ByVal bForceReset As Boolean = False)
        Try
            Call RemoveEvents()

            If (bForceReset = True) Then
                Call Reset()
            End If

            m_Stopped = True

            Call ClearMonitorControls()

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks only the remote column; with an empty remote cell the draw loop stops after drawing
    ''' the local column.
    ''' </summary>
    Public Sub ClearRemoteMonitor()
        Try
            For i As Integer = 0 To Me.RadioView.Items.Count() - 1
                Me.RadioView.Items(i).SubItems(2).Text = String.Empty
            Next
            Me.RadioView.Invalidate(True)
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Square root taken as exp(ln(x) / 2); zero is returned directly because Log(0) is negative
    ''' infinity. For x = 100, exp(4.605 / 2) = 10. Per2Bar calls it only with y of 10 or more.
    ''' </summary>
    Public Function Sqrt(ByVal x As Double) As Double
        Try
            If x = 0 Then
                Return 0
            Else
                Return Math.Exp(Math.Log(x) / 2)
            End If
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a value p into a bar score as 1.51 - 0.4 * log10(y + 3 * sqrt(y)) with y = 10000 * p,
    ''' rounded to two decimals and multiplied by 100. Negative p yields 0, and p below 0.001 yields
    ''' a full 100. For p = 0.01: y = 100, 100 + 30 = 130, log10(130) = 2.114, 1.51 - 0.846 = 0.664,
    ''' rounded to 0.66, giving 66. At p = 0.001 the score is 99, just below the cap.
    ''' </summary>
    Public Function Per2Bar(ByVal p As Double) As Double
        Try
            If p < 0 Then
                Return 0
            ElseIf p < 0.001 Then
                Return 100
            Else
                Dim y As Double = 10000 * p
                Per2Bar = 1.51 - 0.4 * Math.Log(y + 3 * Sqrt(y)) / Math.Log(10)
                Per2Bar = Math.Round(Per2Bar, 2) * 100
            End If
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#End Region

#Region "Refresh the data"

    ''' <summary>
    ''' Pushes one side's stored values into the list cells; p_isLocal picks the local column (cell
    ''' 1) or the remote column (cell 2). A value is written only when it is non-empty and differs
    ''' from the cell. The view is invalidated only if a cell changed and monitoring is running, so
    ''' repeated identical values cause no redraw. The quality row is touched only in Normal mode.
    ''' </summary>
    Private Sub RefreshAllData(ByVal p_isLocal As Boolean)

        Try
            Dim b_RefreshData As Boolean = False

            If (p_isLocal) Then
                If (Me.m_Data.RSSLocal <> String.Empty) Then
                    If Me.RadioView.Items.Count > 0 Then
                        If (Me.RadioView.Items(0).SubItems(1).Text <> Me.m_Data.RSSLocal) Then
                            Me.RadioView.Items(0).SubItems(1).Text = Me.m_Data.RSSLocal
                            b_RefreshData = True
                        End If
                    End If
                End If
            Else
                If (Me.m_Data.RSSRemote <> String.Empty) Then
                    If Me.RadioView.Items.Count > 0 Then
                        If (Me.RadioView.Items(0).SubItems(2).Text <> Me.m_Data.RSSRemote) Then
                            Me.RadioView.Items(0).SubItems(2).Text = Me.m_Data.RSSRemote
                            b_RefreshData = True
                        End If
                    End If
                End If
            End If
            If (b_RefreshData) AndAlso (Not Me.IsStopped) Then
                Me.RadioView.Invalidate(True)
            End If

            ' Cleared so the quality step decides its own invalidation, separately from the power
            ' step.
            b_RefreshData = False

            'Managing the LQ values

            If (Me.m_type = eType.Normal) Then
                If (p_isLocal) Then
                    If (Me.m_Data.QualityLocal <> String.Empty) Then
                        If Me.RadioView.Items.Count > 0 Then
                            ' In Normal mode AddItems built two rows, so Items(1) exists; the
                            ' Count check guards only an empty list.
                            If (Me.RadioView.Items(1).SubItems(1).Text <> Me.m_Data.QualityLocal) Then
                                Me.RadioView.Items(1).SubItems(1).Text = Me.m_Data.QualityLocal
                                b_RefreshData = True
                            End If
                        End If
                    End If
                Else
                    If (Me.m_Data.QualityRemote <> String.Empty) Then
                        If Me.RadioView.Items.Count > 0 Then
                            If (Me.RadioView.Items(1).SubItems(2).Text <> Me.m_Data.QualityRemote) Then
                                Me.RadioView.Items(1).SubItems(2).Text = Me.m_Data.QualityRemote
                                b_RefreshData = True
                            End If
                        End If
                    End If
                End If

                If (b_RefreshData) AndAlso (Not Me.IsStopped) Then
                    Me.RadioView.Invalidate(True)
                End If
            End If

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#End Region

#Region "Event handlers"

#Region "Monitoring values arrived"

    ''' <summary>
    ''' Turns the accumulator's average, given as text, into the quality cell text. An average that
    ''' CInt rounds to 1 shows 0, any other non-negative value goes through Per2Bar, and a negative
    ''' value is kept as is; RadioView_DrawItem shows -1 and -2 as status messages. For "0.01", CInt
    ''' gives 0, so Per2Bar gives "66". Text that is not numeric makes CInt throw, which is logged,
    ''' and nothing is stored.
    ''' </summary>
    Private Sub LocalLQ_Changed(ByVal myArr() As WmuxSnmpMng.CPER.PER, ByVal Avg As String)
        Dim sQuality As String
        Dim sQualityPercentage As String

        Try
            If (CInt(Avg) = 1) Then
                sQuality = "0"
            ElseIf (CInt(Avg) >= 0) Then
                sQualityPercentage = Me.Per2Bar(CDbl(Avg)).ToString

                sQuality = sQualityPercentage
            Else
                sQuality = Avg
            End If

            ' The stored value reaches the cell only on the next RefreshAllData for this side.
            If (Me.m_bRefreshData) Then Me.m_Data.QualityLocal = sQuality

            ' Reports the local column's power and quality texts as they are currently shown in
            ' the cells.
            RaiseEvent RadioViewChanged(Me.RadioView.Items(0).SubItems(1).Text, Me.RadioView.Items(1).SubItems(1).Text, True)
        Catch ex As Exception
            Call WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as LocalLQ_Changed for the remote column, except that Per2Bar runs before the
    ''' branch. Its result is discarded when the average is negative or rounds to 1.
    ''' </summary>
    Private Sub RemoteLQ_Changed(ByVal myArr() As WmuxSnmpMng.CPER.PER, ByVal Avg As String)

        Dim sQuality As String
        Dim sQualityPercentage As String

        Try
            sQualityPercentage = Me.Per2Bar(CDbl(Avg)).ToString

            If (CInt(Avg) = 1) Then
                sQuality = "0"
            ElseIf (CInt(Avg) >= 0) Then
                sQuality = sQualityPercentage
            Else
                sQuality = Avg
            End If

            If (Me.m_bRefreshData) Then Me.m_Data.QualityRemote = sQuality

            RaiseEvent RadioViewChanged(Me.RadioView.Items(0).SubItems(2).Text, Me.RadioView.Items(1).SubItems(2).Text, False)
        Catch ex As Exception
            Call WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "RadioView draw"

    ''' <summary>
    ''' Owner-draws one row. The label is painted in column 0, then the loop visits the local (i =
    ''' 0) and remote (i = 1) cells, parses each cell's text and draws a red "--", a bar with its
    ''' value, or a status message. An empty cell ends the row early, so a blank local cell also
    ''' hides the remote cell. Row 0 holds received power, which is mapped to a bar percentage. Row
    ''' 1 holds a Per2Bar score or a negative status code.
    ''' </summary>
    Private Sub RadioView_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles RadioView.DrawItem
        Dim i As Integer

        Static counter As Integer = 0
        Dim column As Rectangle

        e.DrawBackground()

        m_percentageBounds = e.Bounds()
        m_BadResults = False

        counter += 1

        Try
            m_ItemHeight = e.Bounds.Height

            Me.SuspendLayout()

            For i = 0 To 1
                column = e.Bounds
                column.Width = Me.RadioView.Columns.Item(i).Width

                ' With the row starting at X = 0, the first pass moves the cell rectangle to the
                ' right edge of column 0 and the second pass moves it further by column 1's width,
                ' so each pass lands on its value column. Its width is a third of the list width,
                ' matching the resize layout.
                m_percentageBounds.X += column.Right
                m_percentageBounds.Width = CInt(RadioView.Width / 3)

                If (i = 0) Then
                    ' Fills column 0 with the control color and draws the row title a quarter of
                    ' the row height below the top.
                    e.Graphics.FillRectangle(Me.m_SolidBrush2, New RectangleF(0, m_percentageBounds.Y, Me.RadioView.Columns(0).Width, m_percentageBounds.Height))
                    m_percentageFormat.Alignment = StringAlignment.Near
                    e.Graphics().DrawString(Me.RadioView.Items(e.Index).Text, Me.Font, Me.m_SolidBrush1, New RectangleF(0, CInt(m_percentageBounds.Y + CInt(m_percentageBounds.Height() / 4)), CInt(m_percentageBounds.Width()), CInt(m_percentageBounds.Height())), m_percentageFormat)
                End If

                m_percentageText = Me.RadioView.Items(e.Index).SubItems(i + 1).Text

                Select Case m_percentageText
                    ' Blank cell: layout is resumed and the rest of the row, including UpdateItem,
                    ' is skipped.
                    Case ""
                        Me.ResumeLayout()
                        Exit Sub

                    Case "--"
                        m_percentageFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(m_percentageText, Me.Label2.Font, m_RedBrush, m_percentageBounds, m_percentageFormat)
                    Case Else

                        Try
                            ' If the text is not an integer, the exception is swallowed and
                            ' m_percentageValue keeps the value parsed from the previous cell.
                            m_percentageValue = CInt(m_percentageText)
                        Catch

                        End Try
                        If (e.Index = 0) Then
                            ' Maps received power to a bar percentage. Exactly -95 gives 2; -40 or
                            ' higher gives 100; values in between give (96 - |v|) * 1.785, so -60
                            ' gives 36 * 1.785 = 64.26, stored as 64, and -41 gives 98. -95 needs
                            ' its own case because it matches neither the "> -95" nor the "< -95"
                            ' test. Below -95 counts as no signal: no bar and no value text.
                            Select Case m_percentageValue
                                Case -95
                                    m_percentageValue = 2
                                    m_BadResults = False
                                Case Is >= -40
                                    m_percentageValue = 100
                                    m_BadResults = False
                                Case Is > -95
                                    m_percentageValue = CInt((96 - Math.Abs(m_percentageValue)) * 1.785)
                                    m_BadResults = False
                                Case Is < -95
                                    m_percentageText = "--"
                                    m_percentageValue = 0
                                    m_BadResults = True
                                Case Else
                                    'cannot be there, but if it will, ignore it
                            End Select
                        Else
                            ' On the quality row any negative value is a status code rather than a
                            ' score, and it is drawn as a message below.
                            If (m_percentageValue >= 0) Then
                                m_BadResults = False
                            Else
                                m_BadResults = True
                            End If
                        End If

                        m_fillToBounds = m_percentageBounds
                        Dim topSquare As Single = m_percentageBounds.Y


                        Dim TDMLinkText As Boolean = False

                        If (m_fillToBounds.Width() > 1) Then
                            ' Bar width is m_BarSizeW percent of a third of the row width plus 1,
                            ' centred in that third. For a 300 px row at 95, the width is 96 and X
                            ' moves by (100 - 96) / 2 + 1 = 3. Only the bottom m_BarSize percent
                            ' of the height is kept: a 30 px row at 40 gives Y + 18 and a height
                            ' of 12.
                            m_fillToBounds.Width() = ((m_BarSizeW / 100) * e.Bounds.Width / 3) + 1
                            m_fillToBounds.X() += ((e.Bounds.Width() / 3 - m_fillToBounds.Width()) / 2) + 1
                            If (e.Index = 0) Then
                                m_fillToBounds.Y = m_fillToBounds.Top + ((100 - m_BarSize) / 100) * m_fillToBounds.Height()
                                m_fillToBounds.Height = (m_fillToBounds.Height() * m_BarSize) / 100

                                If m_BadResults Then
                                    m_fillToBounds.Width() = 0
                                Else
                                    ' The power bar is scaled by its percentage: 96 px at 64
                                    ' percent gives 61.44, stored as 61, then 62 with the extra
                                    ' pixel. The brush is rebuilt on these final bounds, so the
                                    ' gradient runs from StartBarColor to BarColor across the
                                    ' visible bar.
                                    m_fillToBounds.Width() = m_fillToBounds.Width() * m_percentageValue / 100
                                    m_fillToBounds.Width += 1
                                    If m_fillBrushRSS IsNot Nothing Then m_fillBrushRSS.Dispose()
                                    m_fillBrushRSS = New LinearGradientBrush(m_fillToBounds, m_StartBarColor, m_BarColor, 0.0F)
                                End If
                            Else 'e.Index = 1
                                m_fillToBounds.Y = m_fillToBounds.Top + ((100 - m_BarSize) / 100) * m_fillToBounds.Height()
                                m_fillToBounds.Height = (m_fillToBounds.Height() * m_BarSize) / 100

                                ' The quality bar is drawn at full width with the red-yellow-green
                                ' blend. Its brush is built the first time a column is drawn, and
                                ' later draws reuse it as built.
                                If m_fillBrushLQ(i) Is Nothing Then
                                    m_fillBrushLQ(i) = New LinearGradientBrush(m_fillToBounds, Color.Transparent, Color.Red, 0.0F)
                                    m_fillBrushLQ(i).InterpolationColors = m_lbColors
                                End If
                            End If
                            ' A zero width, which means no signal on the power row, skips the
                            ' fill.
                            If m_fillToBounds.Width > 0 Then
                                m_fillToBounds.X += 1
                                If (e.Index = 0) And Not TDMLinkText Then
                                    e.Graphics.FillRectangle(m_fillBrushRSS, m_fillToBounds)
                                ElseIf (e.Index = 1) Then
                                    e.Graphics.FillRectangle(m_fillBrushLQ(i), m_fillToBounds)
                                End If
                            End If
                            ' Optional outline around the power bar in LimitColor; the pen is
                            ' disposed right after use.
                            If Me.m_LimitBorder AndAlso e.Index = 0 Then

                                Dim CurrentRect As Rectangle = m_fillToBounds
                                Dim mycolor As Pen = New Pen(Me.m_LimitColor, 1.0F)
                                CurrentRect.Height -= 2
                                e.Graphics().DrawRectangle(mycolor, m_fillToBounds)
                                mycolor.Dispose()

                            End If
                        End If
                        m_percentageFormat.Alignment = StringAlignment.Center

                        ' On the power row, the cell text (the raw received power, not the
                        ' percentage) is centred over the cell unless there is no signal.
                        If (e.Index = 0) Then
                            If Not m_BadResults Then
                                e.Graphics.DrawString(m_percentageText, Me.Label2.Font, m_textBrush, m_percentageBounds, m_percentageFormat)
                            End If
                        ElseIf (Not m_BadResults) Then
                            ' On the quality row with a valid score, the marker icon is placed
                            ' along the bar at the score's fraction of its width, 9 px to the
                            ' left. A 96 px bar at score 66 gives 63.36 - 9, about 54 px from the
                            ' bar's left edge. Tick labels are drawn near the top of the row,
                            ' closer together in wizard mode.
                            If (CInt(m_percentageText) >= 0) Then
                                e.Graphics().DrawIcon(m_Icon, CInt(m_fillToBounds.Left + (CInt(m_percentageValue) / 100 * m_fillToBounds.Width) - 9), CInt((topSquare + 8)))
                            End If
                            Dim tempStringRect As RectangleF = m_fillToBounds
                            tempStringRect.Y = m_percentageBounds.Y + 2
                            If m_wizard Then
                                e.Graphics.DrawString("No Serv   Ethernet   Ethernet + TDM" _
                                                      , Me.Label1.Font, m_textBrush, tempStringRect, m_percentageFormat)
                            Else
                                e.Graphics.DrawString(" No Serv           Ethernet           Ethernet + TDM " _
                                                      , Me.Label1.Font, m_textBrush, tempStringRect, m_percentageFormat)
                            End If
                        Else
                            ' Negative quality codes: -1 shows the evaluating message and -2 the
                            ' waiting-for-data message; any other negative value draws nothing.
                            Select Case CInt(m_percentageText)
                                Case -1
                                    e.Graphics.DrawString(GlobalConsts.LinkQualityEvaluating, Me.Label2.Font, m_textBrush, m_percentageBounds, m_percentageFormat)
                                Case -2
                                    e.Graphics.DrawString(GlobalConsts.RadioViewWaitingForData, Me.Label1.Font, m_textBrush, m_percentageBounds, m_percentageFormat)
                            End Select
                        End If
                End Select
            Next

            DirectCast(Me.RadioView, ListViewFF).UpdateItem(e.Index)
            Me.ResumeLayout()
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the control to its rows and splits the width into three equal columns. Height is the
    ''' image-list height for each row plus 3 or 5 px depending on screen font size; with a header,
    ''' rows get 6 percent extra and the header adds 1.26 text heights. Example: 32 px images, 2
    ''' rows, small fonts and 16 px text give round(67.84) = 68, plus 3, plus 20.16 = 91.16, stored
    ''' as 91. Column 0 is 4 px narrower than the other two.
    ''' </summary>
    Private Sub RadioViewCtrl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim graph As Graphics
        Dim tmpSize As SizeF
        Dim tmpSliderButtonHeight As Integer
        Dim tmpCtrlNewHeight As Integer

        Try
            graph = Me.CreateGraphics
            Using measureFont As New Font("Arial", 9.75, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' The sample string is measured only for its line height in 9.75 pt Arial.
                tmpSize = graph.MeasureString("Hello World123", measureFont)
            End Using
            graph.Dispose()
            If GlobalMethods.IsScreenFontSmall Then
                tmpSliderButtonHeight = 3
            Else
                tmpSliderButtonHeight = 5
            End If

            If Me.HeaderStyle = ColumnHeaderStyle.None Then
                tmpCtrlNewHeight = ((Me.ImageSize.Height * Me.RadioView.Items.Count()) + tmpSliderButtonHeight)
            Else
                tmpCtrlNewHeight = (CInt(Math.Round(Me.ImageSize.Height * 1.06 * Me.RadioView.Items.Count())) + (tmpSliderButtonHeight) + (tmpSize.Height * 1.26))
            End If

            ' Setting Height raises Resize again; on that second pass the height already matches,
            ' so the nesting stops there.
            If Me.Height <> tmpCtrlNewHeight Then
                Me.Height = tmpCtrlNewHeight
            End If

            Me.RadioView.Size = Me.Size

            With Me.RadioView
                .Columns.Item(1).Width = CInt(Me.Width / 3)
                .Columns.Item(2).Width = CInt(Me.Width / 3)
                .Columns.Item(0).Width = CInt(Me.Width / 3) - 4
            End With

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "Monitoring new values arrived"

    ''' <summary>
    ''' May be raised off the UI thread, so the call is re-posted to the UI thread with BeginInvoke
    ''' and the method runs again there. Updates that arrive while stopped are dropped, including
    ''' ones queued before StopMonitor. CommunityType picks the local or remote side. The received
    ''' power is stored as text and, in Normal mode, the frame totals go to that side's accumulator
    ''' before the cells are refreshed.
    ''' </summary>
    Private Sub DeviceMonitorDataUpdated(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)

        Try
            If Me.InvokeRequired = True Then
                Me.BeginInvoke(New UpdateDeviceMonitorDetailsDelegate(AddressOf DeviceMonitorDataUpdated), New Object() {sender, e})
                Exit Sub
            End If

            If Me.IsStopped Then
                Exit Sub
            End If

            Dim newBadFrames As CUInt32
            Dim newTotalFrames As CUInt32
            If e.CommunityType = GlobalConsts.eCommunityType.Local Then
                newBadFrames = New CUInt32(Link.LocalMonitor.MonitorDataObj.BadFrames)
                newTotalFrames = New CUInt32(Link.LocalMonitor.MonitorDataObj.TotalFrames)

                m_Data.RSSLocal = Link.LocalMonitor.MonitorDataObj.RXPower.ToString

                If Me.m_type = eType.Normal Then
                    ' In Normal mode StartMonitor creates LocalLQ before subscribing, so it exists
                    ' here.
                    Me.LocalLQ.Add(newTotalFrames, newBadFrames)
                End If

                Call RefreshAllData(True)
            Else
                newBadFrames = New CUInt32(Link.RemoteMonitor.MonitorDataObj.BadFrames)
                newTotalFrames = New CUInt32(Link.RemoteMonitor.MonitorDataObj.TotalFrames)

                m_Data.RSSRemote = Link.RemoteMonitor.MonitorDataObj.RXPower.ToString

                If Me.m_type = eType.Normal Then
                    Me.RemoteLQ.Add(newTotalFrames, newBadFrames)
                End If

                Call RefreshAllData(False)
            End If
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As WmuxCommonCS.TransitionCompletedEventArgs)
        ' ____________________________________________________________
        ' Method: 	        TransitionCompleted
        ' Input: 	        Sender As Object, e As TransitionCompletedEventArgs
        ' Output: 	        Void 
        ' Description:      Transition Completed handler
        ' ____________________________________________________________
        Try
            ' Re-posted to the UI thread, as in DeviceMonitorDataUpdated. Unlike that handler,
            ' this one does not check IsStopped, although RefreshAllData skips invalidation while
            ' stopped.
            If Me.InvokeRequired = True Then
                Me.BeginInvoke(New TransitionCompletedDelegate(AddressOf TransitionCompleted), New Object() {sender, e})
                Exit Sub
            End If

            ' Connecting a link clears only the remote values, and disconnecting clears both
            ' sides. "--" differs from any numeric cell, so RefreshAllData writes it and
            ' RadioView_DrawItem draws it in red.
            Select Case CType(e.EventID, CBLStateMachine.EventID)
                Case CBLStateMachine.EventID.evACConnectLink
                    'Clean values
                    m_Data.RSSRemote = "--"
                    m_Data.QualityRemote = "--"
                    Call RefreshAllData(False)

                Case CBLStateMachine.EventID.evACDisconnectLink
                    'Clean values
                    m_Data.RSSRemote = "--"
                    m_Data.QualityRemote = "--"
                    m_Data.RSSLocal = "--"
                    m_Data.QualityLocal = "--"
                    Call RefreshAllData(False)
                    Call RefreshAllData(True)

                Case Else
                    'Ignore other messages
            End Select
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Delegates matching the two handler signatures, so BeginInvoke can queue those handlers on
    ''' the UI thread.
    ''' </summary>
    Private Delegate Sub TransitionCompletedDelegate(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

    Private Delegate Sub UpdateDeviceMonitorDetailsDelegate(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)

#End Region

End Class
