' A Windows Forms user control that shows the TDM service state for the local and remote sites of
' a link: drop counters, per-trunk port statuses, a quality bar and a hot-standby indicator.
' Callers poll it through ITDMServiceControl. setTdmCurrentDrops and araTdmQualityUpdate parse
' counter strings from the local or remote monitor and show either the raw accumulated value or
' the value since a stored baseline. setLineStatuses pushes trunk statuses into the two port
' controls, then refreshes the port caption and hot-standby colours, while clear and ClearRemote
' blank the display. Option Compare Text makes the = and <> string comparisons below
' case-insensitive.
Option Compare Text

Imports WmuxCommonCS

Public Class ctlTDMService2000
    Implements BraveRo.Interfaces.ITDMServiceControl

    ''' <summary>
    ''' Baselines captured when counters are cleared; in Current mode the display is the live
    ''' counter minus these. The drops baselines are shared by setTdmCurrentDrops and
    ''' araTdmQualityUpdate, so a clear through either one moves the baseline the other uses.
    ''' </summary>
    Private m_tdmCurrentDropsLocal As UInt32 = 0
    Private m_tdmCurrentDropsRemote As UInt32 = 0
    Private m_tdmCurrentTransferredLocal As UInt64 = 0
    Private m_tdmCurrentTransferredRemote As UInt64 = 0

    ''' <summary>
    ''' Resolved from the Caliburn.Micro IoC container in the constructor and read only by UserType.
    ''' </summary>
    Private m_settings As WmuxDALIntefaces.IRuntimeSettings

    ''' <summary>
    ''' InitializeComponent must run first so the labels and child controls exist before culture and
    ''' caption changes are applied. PadLeft(4 + Length) always prepends exactly four spaces, e.g. a
    ''' 6-character caption padded to 10 gets four leading blanks. The port controls are sized from
    ''' each site's mounted trunk count, so the link's site reflectors must already be available
    ''' when this control is built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)

        m_settings = Caliburn.Micro.IoC.Get(Of WmuxDALIntefaces.IRuntimeSettings)()

        TDMViewAMA.CaptionSub = WmuxCommonCS.GlobalResource.ctlTDMService2000Txt_TBFRTiltle
        TDMViewAMA.CaptionSub = TDMViewAMA.CaptionSub.PadLeft(4 + TDMViewAMA.CaptionSub.Length)

        lblErrors.Text = lblErrors.Text.PadLeft(4 + lblErrors.Text.Length)
        lblPorts.Text = lblPorts.Text.PadLeft(4 + lblPorts.Text.Length)

        TDMPortsLocal.Init(WmuxBusinessLogic.Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, True)

        TDMPortsRemote.Init(WmuxBusinessLogic.Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr, False)

    End Sub

    ''' <summary>
    ''' Parses the monitor's drop counter for one side and writes either the total or the count
    ''' since the baseline to that side's label. When p_clearCounters is True the baseline becomes
    ''' the live value, so Current mode then shows 0. Otherwise a baseline larger than the live
    ''' value, as after a counter restart, is reset to 0. This keeps the UInt32 subtraction from
    ''' going below zero. Example: baseline 120, live 150 shows 30 in Current and 150 in
    ''' Accumulative; if live falls to 5 the baseline becomes 0 and both show 5. Returns False only
    ''' after logging an exception.
    ''' </summary>
    Friend Function setTdmCurrentDrops(ByVal p_clearCounters As Boolean, _
                                       ByVal p_isLocal As Boolean) As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.setTdmCurrentDrops

        Dim tdmCurrentDrops As UInt32
        Dim tdmDrops As UInt32

        Try
            Dim m_tempDrops As UInt32

            If p_isLocal Then
                ' If the string does not parse, tdmDrops keeps its default 0, which also resets
                ' any non-zero baseline in the branch below.
                If UInt32.TryParse(WmuxBusinessLogic.Link.LocalMonitor.MonitorDataObj.TDMCurrentDrops, m_tempDrops) AndAlso CType(m_tempDrops, Int64) > -1 Then
                    tdmDrops = m_tempDrops
                End If

                If p_clearCounters Then
                    m_tdmCurrentDropsLocal = tdmDrops
                Else

                    If m_tdmCurrentDropsLocal > tdmDrops Then
                        m_tdmCurrentDropsLocal = 0
                    End If

                End If

                tdmCurrentDrops = m_tdmCurrentDropsLocal

                Dim tdmDropsDisplay As String

                If rbtnAccumulative.Checked Then
                    tdmDropsDisplay = tdmDrops.ToString()
                Else
                    tdmDropsDisplay = Convert.ToString(tdmDrops - tdmCurrentDrops)
                End If

                ' The label is only reassigned when the text changes, which avoids redundant
                ' repaints on each poll.
                If Not lblLocalErrors.Text.Equals(tdmDropsDisplay) Then
                    lblLocalErrors.Text = tdmDropsDisplay
                End If


            Else

                ' Mirrors the local branch using the remote monitor, the remote baseline and the
                ' remote label.
                If UInt32.TryParse(WmuxBusinessLogic.Link.RemoteMonitor.MonitorDataObj.TDMCurrentDrops, m_tempDrops) AndAlso CType(m_tempDrops, Int64) > -1 Then
                    tdmDrops = m_tempDrops
                End If

                If p_clearCounters Then
                    m_tdmCurrentDropsRemote = tdmDrops
                Else

                    If m_tdmCurrentDropsRemote > tdmDrops Then

                        m_tdmCurrentDropsRemote = 0

                    End If
                End If

                tdmCurrentDrops = m_tdmCurrentDropsRemote


                Dim tdmDropsDisplay As String

                If rbtnAccumulative.Checked Then
                    tdmDropsDisplay = tdmDrops.ToString()
                Else
                    tdmDropsDisplay = Convert.ToString(tdmDrops - tdmCurrentDrops)
                End If

                If Not lblRemoteErrors.Text.Equals(tdmDropsDisplay) Then
                    lblRemoteErrors.Text = tdmDropsDisplay
                End If

            End If

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Feeds one side's trunk status string, converted to an array, into that side's port control
    ''' together with the master site's active trunks. Products with combo support use the overload
    ''' without a loopback table, and the others also pass that site's loopback table. A null or
    ''' empty status string leaves the ports untouched. The caption and hot-standby refresh still
    ''' run.
    ''' </summary>
    Friend Function setLineStatuses(ByVal p_isLocal As Boolean) As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.setLineStatuses

        Try

            Dim tdmLineStatuses As String

            If p_isLocal Then

                tdmLineStatuses = WmuxBusinessLogic.Link.LocalMonitor.MonitorDataObj.TDMLineStatuses

                If (String.IsNullOrEmpty(tdmLineStatuses) = False) Then

                    If WmuxBusinessLogic.Link.LocalProductId.ComboProductsSupported Then
                        TDMPortsLocal.updateTDMPorts(WmuxBusinessLogic.CMonitorDataObj.ConvertTrunksStatusesToArray(tdmLineStatuses), WmuxBusinessLogic.Link.MasterSiteReflector.ActiveTrunks)
                    Else

                        TDMPortsLocal.updateTDMPorts(WmuxBusinessLogic.CMonitorDataObj.ConvertTrunksStatusesToArray(tdmLineStatuses), WmuxBusinessLogic.Link.LocalSiteReflector.LoopbackTable, WmuxBusinessLogic.Link.MasterSiteReflector.ActiveTrunks)

                    End If
                End If

            Else

                tdmLineStatuses = WmuxBusinessLogic.Link.RemoteMonitor.MonitorDataObj.TDMLineStatuses

                If (String.IsNullOrEmpty(tdmLineStatuses) = False) Then

                    If WmuxBusinessLogic.Link.RemoteProductId.ComboProductsSupported Then
                        TDMPortsRemote.updateTDMPorts(WmuxBusinessLogic.CMonitorDataObj.ConvertTrunksStatusesToArray(tdmLineStatuses), WmuxBusinessLogic.Link.MasterSiteReflector.ActiveTrunks)
                    Else

                        TDMPortsRemote.updateTDMPorts(WmuxBusinessLogic.CMonitorDataObj.ConvertTrunksStatusesToArray(tdmLineStatuses), WmuxBusinessLogic.Link.RemoteSiteReflector.LoopbackTable, WmuxBusinessLogic.Link.MasterSiteReflector.ActiveTrunks)

                    End If
                End If
            End If

            ' These run on every call for either side, so the port caption and header colours
            ' follow whichever side was polled last.
            setTDMType()

            If OPOSupported Then
                HotStandbyUpdate()
            End If

            Return True

        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Resets the display to its empty state without touching the counter baselines. With ARA
    ''' support, both value columns of every quality row are blanked and any image index above 0 is
    ''' set back to 0. The header colours restored here match the normal-state colours
    ''' HotStandbyUpdate uses. The radio buttons stay disabled until araTdmQualityUpdate next runs
    ''' with list items present.
    ''' </summary>
    Public Sub clear(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.clear

        Try

            If p_isARASupported Then

                For _count As Integer = 0 To TDMViewAMA.Items.Count - 1 Step 1
                    TDMViewAMA.Items(_count).SubItems(1).Text = ""
                    TDMViewAMA.Items(_count).SubItems(2).Text = ""

                    If TDMViewAMA.Items(_count).ImageIndex > 0 Then
                        TDMViewAMA.Items(_count).ImageIndex = 0
                    End If
                Next
            End If

            lblLocalErrors.Text = String.Empty
            lblRemoteErrors.Text = String.Empty

            If lblHotStandbyActive.Visible Then
                lblHotStandbyActive.Visible = False
                lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
                lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
                lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
            End If

            TDMPortsLocal.clear()
            TDMPortsRemote.clear()

            ClearTDMType()

            rbtnAccumulative.Enabled = False
            rbtnCurrent.Enabled = False

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks only the remote side: quality column 2, the remote error label and remote ports. The
    ''' image index reset still applies to every row, because the icon is per row rather than per
    ''' column.
    ''' </summary>
    Public Sub ClearRemote(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.ClearRemote

        Try
            If p_isARASupported Then

                For _count As Integer = 0 To TDMViewAMA.Items.Count - 1 Step 1
                    TDMViewAMA.Items(_count).SubItems(2).Text = ""

                    If TDMViewAMA.Items(_count).ImageIndex > 0 Then
                        TDMViewAMA.Items(_count).ImageIndex = 0
                    End If
                Next
            End If

            lblRemoteErrors.Text = String.Empty

            TDMPortsRemote.clear()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' The community type picks the side: eCommL16000 reads the local monitor into column 1, and
    ''' eCommR1800 reads the remote monitor into column 2. Any other value leaves newValue False, so
    ''' nothing is drawn. The Static strings keep, per instance, the last quality text pushed for
    ''' each side and are updated ByRef by CompareTDMValues. Only row 0 of the list is compared, and
    ''' TDMUpdatedData is called only when that comparison reports a change.
    ''' </summary>
    Public Sub araTdmQualityUpdate(ByVal p_clearCounters As Boolean, ByVal p_communityType As WmuxCommonCS.GlobalConsts.eCommunityType) Implements BraveRo.Interfaces.ITDMServiceControl.araTdmQualityUpdate
        Static tdmLocalModelBytes As String
        Static tdmRemoteModelBytes As String
        Dim newValue As Boolean
        Dim displayValue As String
        Dim tempCounters, tdmDrops As UInt32
        Dim tdmBlocks As UInt64


        Try
            newValue = False
            displayValue = String.Empty

            If TDMViewAMA.Items.Count > 0 Then

                Select Case p_communityType

                    Case WmuxCommonCS.GlobalConsts.eCommunityType.eCommL16000
                        If WmuxBusinessLogic.Link.LocalMonitor IsNot Nothing Then

                            If UInt32.TryParse(WmuxBusinessLogic.Link.LocalMonitor.MonitorDataObj.TDMCurrentDrops, tempCounters) AndAlso CType(tempCounters, Int64) > -1 Then
                                tdmDrops = tempCounters
                            End If

                            ' A blocks string that is not numeric makes Convert throw, so the
                            ' catch below logs it and this call updates nothing.
                            If Convert.ToInt64(WmuxBusinessLogic.Link.LocalMonitor.MonitorDataObj.TDMCurrentBlocks) > -1 Then
                                tdmBlocks = Convert.ToUInt64(WmuxBusinessLogic.Link.LocalMonitor.MonitorDataObj.TDMCurrentBlocks)
                            End If

                            If p_clearCounters Then

                                m_tdmCurrentDropsLocal = tdmDrops
                                m_tdmCurrentTransferredLocal = tdmBlocks

                            Else

                                ' If either drops or blocks went backwards, both baselines for
                                ' this side are zeroed together so the pair stays consistent.
                                If (m_tdmCurrentDropsLocal > tdmDrops OrElse m_tdmCurrentTransferredLocal > tdmBlocks) Then
                                    m_tdmCurrentDropsLocal = 0
                                    m_tdmCurrentTransferredLocal = 0
                                End If

                            End If

                            If rbtnAccumulative.Checked Then

                                newValue = CompareTDMValues(tdmLocalModelBytes, TDMViewAMA.Items(0).SubItems(1).Text, WmuxBusinessLogic.Link.LocalMonitor.TDMQualityDisplay)

                                displayValue = WmuxBusinessLogic.Link.LocalMonitor.TDMQualityDisplay

                            Else

                                ' Asks the monitor to compute the Current quality from this side's
                                ' stored block baseline (as Double) and drop baseline, then reads
                                ' the result from TDMQualityDisplayCurrent.
                                WmuxBusinessLogic.Link.LocalMonitor.CalculateTDMQualityForCurrent(CType(m_tdmCurrentTransferredLocal, Double), m_tdmCurrentDropsLocal)

                                newValue = CompareTDMValues(tdmLocalModelBytes, TDMViewAMA.Items(0).SubItems(1).Text, WmuxBusinessLogic.Link.LocalMonitor.TDMQualityDisplayCurrent)

                                displayValue = WmuxBusinessLogic.Link.LocalMonitor.TDMQualityDisplayCurrent
                            End If

                        End If

                    Case WmuxCommonCS.GlobalConsts.eCommunityType.eCommR1800
                        If WmuxBusinessLogic.Link.RemoteMonitor IsNot Nothing Then

                            If UInt32.TryParse(WmuxBusinessLogic.Link.RemoteMonitor.MonitorDataObj.TDMCurrentDrops, tempCounters) AndAlso CType(tempCounters, Int64) > -1 Then
                                tdmDrops = tempCounters
                            End If

                            If Convert.ToInt64(WmuxBusinessLogic.Link.RemoteMonitor.MonitorDataObj.TDMCurrentBlocks) > -1 Then
                                tdmBlocks = Convert.ToUInt64(WmuxBusinessLogic.Link.RemoteMonitor.MonitorDataObj.TDMCurrentBlocks)
                            End If

                            If p_clearCounters Then

                                m_tdmCurrentDropsRemote = tdmDrops
                                m_tdmCurrentTransferredRemote = tdmBlocks

                            Else

                                If (m_tdmCurrentDropsRemote > tdmDrops OrElse m_tdmCurrentTransferredRemote > tdmBlocks) Then
                                    m_tdmCurrentDropsRemote = 0
                                    m_tdmCurrentTransferredRemote = 0
                                End If

                            End If

                            If rbtnAccumulative.Checked Then

                                newValue = CompareTDMValues(tdmRemoteModelBytes, TDMViewAMA.Items(0).SubItems(2).Text, WmuxBusinessLogic.Link.RemoteMonitor.TDMQualityDisplay)

                                displayValue = WmuxBusinessLogic.Link.RemoteMonitor.TDMQualityDisplay

                            Else

                                ' Same calculation as the local branch, using the remote monitor
                                ' and remote baselines.
                                WmuxBusinessLogic.Link.RemoteMonitor.CalculateTDMQualityForCurrent(CType(m_tdmCurrentTransferredRemote, Double), m_tdmCurrentDropsRemote)

                                newValue = CompareTDMValues(tdmRemoteModelBytes, TDMViewAMA.Items(0).SubItems(2).Text, WmuxBusinessLogic.Link.RemoteMonitor.TDMQualityDisplayCurrent)

                                displayValue = WmuxBusinessLogic.Link.RemoteMonitor.TDMQualityDisplayCurrent
                            End If
                        End If
                End Select


                If newValue Then
                    TDMViewAMA.TDMUpdatedData(p_communityType, displayValue)
                End If

                ' Both mode buttons are enabled on the first update with list items after clear
                ' disabled them.
                If rbtnAccumulative.Enabled = False Then
                    rbtnAccumulative.Enabled = True
                    rbtnCurrent.Enabled = True
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Styles the quality bar with a 40-pixel bar, multi-colour mode, a red/yellow/green blend, two
    ''' size values passed as strings and a SubLimit of 0.
    ''' </summary>
    Public Sub adjust() Implements BraveRo.Interfaces.ITDMServiceControl.adjust
        Try
            TDMViewAMA.BarSize = 40
            TDMViewAMA.CaptionRelativePosition = False
            TDMViewAMA.Style = BraveRo.LinkQualityCtrl.eStyle.MultipleColor
            TDMViewAMA.BlendColor1 = Color.Red
            TDMViewAMA.BlendColor2 = Color.Yellow
            TDMViewAMA.BlendColor3 = Color.Green
            TDMViewAMA.SizeColor1 = "0.3"
            TDMViewAMA.SizeColor2 = "0.6"
            TDMViewAMA.SubLimit = 0
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loopbacks can be opened only when the link reports at least one current trunk and the user
    ''' type is not Viewer.
    ''' </summary>
    Public Sub updateContextMenu() Implements BraveRo.Interfaces.ITDMServiceControl.updateContextMenu

        If WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr > 0 AndAlso UserType <> WmuxCommonCS.GlobalConsts.eUserType.Viewer Then
            mnuItmLoopbacks.Enabled = True
        Else
            mnuItmLoopbacks.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' These Shadows properties just forward to the base Control, so the standard members can be
    ''' reached through the ITDMServiceControl interface.
    ''' </summary>
    Public Shadows Property Anchor() As System.Windows.Forms.AnchorStyles Implements BraveRo.Interfaces.ITDMServiceControl.Anchor
        Get
            Return MyBase.Anchor
        End Get
        Set(ByVal value As System.Windows.Forms.AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    Public Sub UpdatePorts() Implements BraveRo.Interfaces.ITDMServiceControl.UpdatePorts

        Try
            TDMPortsLocal.Update(WmuxBusinessLogic.Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, True)
            TDMPortsRemote.Update(WmuxBusinessLogic.Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr, False)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns this instance so interface callers can place it in a container as a plain Control.
    ''' </summary>
    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements BraveRo.Interfaces.ITDMServiceControl.Control
        Get
            Return Me
        End Get
    End Property

    Public Shadows Property Height() As Integer Implements BraveRo.Interfaces.ITDMServiceControl.Height
        Get
            Return MyBase.Height
        End Get
        Set(ByVal value As Integer)
            MyBase.Height = value
        End Set
    End Property

    Public Shadows Property Location() As System.Drawing.Point Implements BraveRo.Interfaces.ITDMServiceControl.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As System.Drawing.Point)
            MyBase.Location = value
        End Set
    End Property

    Public Shadows Property Name() As String Implements BraveRo.Interfaces.ITDMServiceControl.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public Shadows Property Size() As System.Drawing.Size Implements BraveRo.Interfaces.ITDMServiceControl.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.Size = value
        End Set
    End Property

    Public Shadows Property TabIndex() As Integer Implements BraveRo.Interfaces.ITDMServiceControl.TabIndex
        Get
            Return MyBase.TabIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property

    Public Shadows Property Top() As Integer Implements BraveRo.Interfaces.ITDMServiceControl.Top
        Get
            Return MyBase.Top
        End Get
        Set(ByVal value As Integer)
            MyBase.Top = value
        End Set
    End Property

    Public Shadows Property Visible() As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the quality bar control, so enabling or disabling monitoring affects only that
    ''' bar.
    ''' </summary>
    Public Property MonitorEnabled() As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.MonitorEnabled

        Get
            Return TDMViewAMA.MonitorEnabled
        End Get
        Set(ByVal value As Boolean)
            TDMViewAMA.MonitorEnabled = value
        End Set

    End Property

    Public Property VisibleTDMViewAra() As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.VisibleTDMViewAra
        Get
            Return TDMViewAMA.Visible
        End Get
        Set(ByVal value As Boolean)
            TDMViewAMA.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Setting False only unchecks rbtnCurrent. The update methods show accumulated values only
    ''' while rbtnAccumulative is checked, so with neither checked they still show since-baseline
    ''' values.
    ''' </summary>
    Public Property CountersCurrentMode() As Boolean Implements BraveRo.Interfaces.ITDMServiceControl.CountersCurrentMode
        Get
            Return rbtnCurrent.Checked
        End Get
        Set(ByVal value As Boolean)
            rbtnCurrent.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Runs Dispose(True) and then, in the Finally block even if that throws, the base Dispose with
    ''' the current Disposing flag.
    ''' </summary>
    Protected Overloads Sub Dispose() Implements BraveRo.Interfaces.ITDMServiceControl.Dispose
        Try
            Dispose(True)
        Finally
            MyBase.Dispose(Me.Disposing)
        End Try
    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' Decides whether the quality text must be redrawn. It returns True when the new text differs
    ''' from what is shown, or is non-empty while nothing is shown, or differs from the last value
    ''' remembered in CurrentValue. On True the remembered value is replaced, so repeated identical
    ''' updates stop returning True. Example: remembered "A", shown "A", new "A" gives False; new
    ''' "B" gives True and remembers "B". With Option Compare Text, "a" versus "A" counts as no
    ''' change.
    ''' </summary>
    Private Function CompareTDMValues(ByRef CurrentValue As String, ByVal CurrentDisplayedString As String, ByVal TDMQuality As String) As Boolean

        Dim m_boolToReturn As Boolean

        Try
            m_boolToReturn = False

            If CurrentDisplayedString <> String.Empty Then

                If TDMQuality <> CurrentDisplayedString Then
                    m_boolToReturn = True
                End If

            Else

                If TDMQuality <> String.Empty Then
                    m_boolToReturn = True
                End If
            End If

            If CurrentValue <> TDMQuality Then
                m_boolToReturn = True
            End If

            If m_boolToReturn Then
                CurrentValue = TDMQuality
            End If


            Return m_boolToReturn
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The caption is only rewritten when the trunk type description is not already in it, so
    ''' repeated calls leave it stable. An empty description makes IndexOf return 0 and leaves the
    ''' caption unchanged.
    ''' </summary>
    Private Sub setTDMType()

        Try
            If lblPorts.Text.IndexOf(WmuxBusinessLogic.Link.LocalSiteReflector.IDUObj.TrunksTypeDesc) < 0 Then
                lblPorts.Text = "     " & WmuxBusinessLogic.Link.LocalSiteReflector.IDUObj.TrunksTypeDesc & " " & WmuxCommonCS.GlobalResource.ctlTDMService1800Msg_Ports
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Width - 1 and Height - 1 keep the right and bottom edges of the 1-pixel border inside the
    ''' panel. The brush and pen are released by the Using block.
    ''' </summary>
    Private Sub DrawRectangle(ByVal p_color As Color, ByVal p_borderPixels As Integer, ByVal e As System.Windows.Forms.PaintEventArgs)

        Try
            Using t_brush As New SolidBrush(p_color), t_pen As New Pen(t_brush, p_borderPixels)
                e.Graphics.DrawRectangle(t_pen, _
                    New Rectangle(0, 0, pnlTDM.Width - 1, pnlTDM.Height - 1))
            End Using

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Restores the generic ports caption. The next setTDMType call then rewrites it with the type
    ''' description unless the generic text already contains that description.
    ''' </summary>
    Private Sub ClearTDMType()


        Try
            lblPorts.Text = "     " & WmuxCommonCS.GlobalResource.genTxt_TdmPorts
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' In the limited application state the user gets an information box and the dialog is not
    ''' opened. The trunk count is rechecked here because the menu may not have been refreshed since
    ''' the link changed. The dialog opens read-only if either site is read-only and is disposed
    ''' after it closes.
    ''' </summary>
    Private Sub mnuItmLoopbacks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItmLoopbacks.Click
        Try
            If WmuxBusinessLogic.Link.LimitedStatesManager IsNot Nothing Then

                If WmuxBusinessLogic.Link.LimitedStatesManager.CheckLimitedState = WmuxBusinessLogic.CLimitedStatesManager.eApplicationStates.eLimited Then

                    MessageBox.Show(WmuxCommonCS.GlobalConsts.UNSUPPORTED_DUE_LIMITED, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub
                End If
            End If

            If WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr > 0 Then
                Dim frm As New frmLoopback2000(ReadOnlyMode)

                frm.ShowDialog()
                frm.Dispose()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub pnlTDM_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTDM.Paint

        Try
            DrawRectangle(System.Drawing.SystemColors.Highlight, 1, e)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clicking either section label moves focus to it.
    ''' </summary>
    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblPorts.MouseClick, lblErrors.MouseClick
        CType(sender, System.Windows.Forms.Control).Focus()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' True when either site reflector is read-only.
    ''' </summary>
    Private ReadOnly Property ReadOnlyMode() As Boolean
        Get
            Return WmuxBusinessLogic.Link.LocalSiteReflector.ReadOnly OrElse WmuxBusinessLogic.Link.RemoteSiteReflector.ReadOnly
        End Get
    End Property

    Private ReadOnly Property UserType() As WmuxCommonCS.GlobalConsts.eUserType
        Get
            Return m_settings.UserType
        End Get
    End Property

    ''' <summary>
    ''' True only when the common feature set of both agents includes OPO and both sites have a
    ''' supported hot-standby object. The AndAlso chain makes the null checks guard the Supported
    ''' reads. It also means t_features is read only after CommonSupportedFeatures has returned
    ''' True. Any exception counts as not supported.
    ''' </summary>
    Private ReadOnly Property OPOSupported() As Boolean
        Get
            Dim t_features As WmuxBusinessLogic.CProductID.Features

            Try

                If WmuxBusinessLogic.Link.LocalProductId.CommonSupportedFeatures(WmuxBusinessLogic.Link.LocalProductId.AgentVersion, WmuxBusinessLogic.Link.RemoteProductId.AgentVersion, t_features) AndAlso _
                    t_features.OPO AndAlso _
                    WmuxBusinessLogic.Link.LocalSiteReflector.HotStandbyObj IsNot Nothing AndAlso _
                    WmuxBusinessLogic.Link.LocalSiteReflector.HotStandbyObj.Supported AndAlso _
                    WmuxBusinessLogic.Link.RemoteSiteReflector.HotStandbyObj IsNot Nothing AndAlso _
                    WmuxBusinessLogic.Link.RemoteSiteReflector.HotStandbyObj.Supported Then

                    Return True

                Else

                    Return False

                End If

            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Shows the master site's hot-standby text and colours the header red in two cases: status
    ''' active with mode secondary, and status notActive with mode primary. Example: active and
    ''' primary keeps the normal colours, while notActive and primary turns it red. The label's fore
    ''' colour tells active from notActive, and any other status hides the label and restores the
    ''' normal colours.
    ''' </summary>
    Private Sub HotStandbyUpdate()

        Try
            Dim t_hotStandby As WmuxBusinessLogic.CHotStandby = WmuxBusinessLogic.Link.MasterSiteReflector.HotStandbyObj

            If lblHotStandbyActive.Text <> t_hotStandby.HotStandbyDisplayValue Then
                lblHotStandbyActive.Text = t_hotStandby.HotStandbyDisplayValue
            End If

            If t_hotStandby.Status = WmuxBusinessLogic.CHotStandby.eHotStandbyStatuses.active Then

                lblHotStandbyActive.ForeColor = System.Drawing.SystemColors.HighlightText
                lblHotStandbyActive.Visible = True

                If t_hotStandby.Mode = WmuxBusinessLogic.CHotStandby.eHotStandbyModes.secondary Then
                    lblgTDM.BackColor = Color.Red
                    lblgTDM.BackColorDark = Color.Red
                    lblgTDM.BackColorLight = Color.Red
                Else
                    lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
                    lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
                    lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
                End If


            ElseIf t_hotStandby.Status = WmuxBusinessLogic.CHotStandby.eHotStandbyStatuses.notActive Then
                lblHotStandbyActive.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
                lblHotStandbyActive.Visible = True

                If t_hotStandby.Mode = WmuxBusinessLogic.CHotStandby.eHotStandbyModes.primary Then
                    lblgTDM.BackColor = Color.Red
                    lblgTDM.BackColorDark = Color.Red
                    lblgTDM.BackColorLight = Color.Red
                Else
                    lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
                    lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
                    lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
                End If
            Else
                lblHotStandbyActive.Visible = False
                lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
                lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
                lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region


End Class
