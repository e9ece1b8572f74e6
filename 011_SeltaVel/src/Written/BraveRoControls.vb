' Written for the build: the BraveRo controls that 011's designers and forms create and that no
' part declares (shared/parts/011.md, "Controls missing from 018/025"; 025.md, "Other parts also
' name BraveRo classes found nowhere"). They keep the BraveRo namespace the designers name, and
' hold only the members that 011 calls. ListViewFixedHeaders is 026's (026_WmuxWizard/src/
' BraveRoControls.vb); 026 holds a ctlTxRatioConfig too, without the Changed event and
' IsATTDConfigured that frmCnfgMilRTGSS uses, so this part keeps its own.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxDALCommon
Imports WmuxDALIntefaces

Namespace Global.BraveRo

    ''' <summary>
    ''' The 1000 series antenna-gain editor of frmAntennaGain: the common antenna gain, feeder loss
    ''' and EIRP editor (ctlAntennaGain) as it is.
    ''' </summary>
    Public Class ctlAntennaGain1000
        Inherits ctlAntennaGain
    End Class

    ''' <summary>
    ''' The radio frame pattern (RFP) view of the GPS sync unit's configuration page: the HSS RFP
    ''' view (ctlHSSRFPStatus) as it is.
    ''' </summary>
    Public Class ctlHSSRFPStatusGss
        Inherits ctlHSSRFPStatus
    End Class

    ''' <summary>
    ''' The live panel of a GPS sync unit in the monitor: time, position, satellites in view and
    ''' the Tx phase.
    ''' </summary>
    Public Class ctlGSSMonitor
        Inherits UserControl

        Private ReadOnly m_values As New Dictionary(Of String, Label)
        Private ReadOnly m_layout As New TableLayoutPanel()

        Public Sub New()
            m_layout.ColumnCount = 2
            m_layout.Dock = DockStyle.Fill
            m_layout.AutoSize = True
            AddRow("Time", GlobalResource.genDateTime)
            AddRow("Latitude", "Latitude")
            AddRow("Longitude", "Longitude")
            AddRow("Satellites", "Satellites")
            AddRow("TxPhase", "Tx Phase")
            Me.Controls.Add(m_layout)
            Me.Height = m_values.Count * 22 + 6
        End Sub

        Private Sub AddRow(ByVal key As String, ByVal caption As String)
            Dim lblCaption As New Label() With {.Text = If(String.IsNullOrEmpty(caption), key, caption), .AutoSize = True}
            Dim lblValue As New Label() With {.Name = "lbl" & key, .Text = String.Empty, .AutoSize = True}
            m_layout.Controls.Add(lblCaption)
            m_layout.Controls.Add(lblValue)
            m_values(key) = lblValue
        End Sub

        ''' <summary>The text shown for one value (Time, Latitude, Longitude, Satellites, TxPhase).</summary>
        Public ReadOnly Property ValueText(ByVal key As String) As String
            Get
                Return m_values(key).Text
            End Get
        End Property

        Public Sub UpdateGSSMonitorData(ByVal p_time As String, ByVal p_latitude As String, ByVal p_longitude As String,
                                        ByVal p_numOfSatellites As Integer, ByVal p_txPhase As String)
            m_values("Time").Text = p_time
            m_values("Latitude").Text = p_latitude
            m_values("Longitude").Text = p_longitude
            m_values("Satellites").Text = p_numOfSatellites.ToString()
            m_values("TxPhase").Text = p_txPhase
        End Sub

        Public Sub ClearGSSMonitorData()
            For Each lbl As Label In m_values.Values
                lbl.Text = String.Empty
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Edits the Tx ratio (ATDD) of a link: a track bar over the unit's allowed range, in tenths
    ''' of a percent (500 = 50%). Raises Changed when the user moves it; IsDirty compares with the
    ''' value read from the unit.
    ''' </summary>
    Public Class ctlTxRatioConfig
        Inherits UserControl

        Public Event Changed As EventHandler

        Private ReadOnly m_track As New TrackBar()
        Private ReadOnly m_lblValue As New Label()
        Private ReadOnly m_lblSites As New Label()
        Private m_atdd As CAtddMasterObj
        Private m_initialValue As Integer = -1
        Private m_loading As Boolean
        Private m_forceSet As Boolean
        Private m_isReadOnly As Boolean

        Public Sub New()
            m_track.Dock = DockStyle.Top
            m_track.TickStyle = TickStyle.None
            m_track.SmallChange = 5
            m_track.LargeChange = 50
            m_lblValue.Dock = DockStyle.Top
            m_lblValue.TextAlign = ContentAlignment.MiddleCenter
            m_lblSites.Dock = DockStyle.Top
            Me.Controls.Add(m_lblSites)
            Me.Controls.Add(m_lblValue)
            Me.Controls.Add(m_track)
            AddHandler m_track.ValueChanged, AddressOf OnTrackValueChanged
            ResetData()
        End Sub

        Private Sub OnTrackValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            ShowValue()
            If Not m_loading Then RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Private Sub ShowValue()
            m_lblValue.Text = (m_track.Value / 10.0).ToString("0.0") & "%"
        End Sub

        ''' <summary>Writes the value even if unchanged (set by the wizard on installation).</summary>
        <System.ComponentModel.DefaultValue(False)>
        Public Property ForceSet As Boolean
            Get
                Return m_forceSet
            End Get
            Set(value As Boolean)
                m_forceSet = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(False)>
        Public Property IsReadOnly As Boolean
            Get
                Return m_isReadOnly
            End Get
            Set(value As Boolean)
                m_isReadOnly = value
                m_track.Enabled = Not value
            End Set
        End Property

        ''' <summary>The chosen ratio in tenths of a percent, -1 before data is loaded.</summary>
        Public ReadOnly Property DesiredValue As Integer
            Get
                If m_atdd Is Nothing Then Return -1
                Return m_track.Value
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean
            Get
                If m_atdd Is Nothing Then Return False
                Return m_forceSet OrElse m_track.Value <> m_initialValue
            End Get
        End Property

        ''' <summary>True when the chosen ratio is not the symmetric default (50%).</summary>
        Public ReadOnly Property IsATTDConfigured As Boolean
            Get
                Return DesiredValue <> -1 AndAlso DesiredValue <> CAtddMasterObj.ATDD_DEFAULT_RATIO
            End Get
        End Property

        ''' <summary>
        ''' True when the chosen ratio lies outside the limits that every channel bandwidth allows;
        ''' p_criticalParam then names the limit crossed.
        ''' </summary>
        Public Function IsOutsideSubLimits(ByRef p_criticalParam As String) As Boolean
            If m_atdd Is Nothing OrElse Not m_atdd.DrawSubLimits Then Return False
            If m_track.Value < m_atdd.SubMin Then
                p_criticalParam = (m_atdd.SubMin / 10.0).ToString("0.0") & "%"
                Return True
            End If
            If m_track.Value > m_atdd.SubMax Then
                p_criticalParam = (m_atdd.SubMax / 10.0).ToString("0.0") & "%"
                Return True
            End If
            Return False
        End Function

        Public Sub ResetData()
            m_loading = True
            m_atdd = Nothing
            m_initialValue = -1
            m_forceSet = False
            m_track.Minimum = 0
            m_track.Maximum = 1000
            m_track.Value = CAtddMasterObj.ATDD_DEFAULT_RATIO
            m_lblSites.Text = String.Empty
            ShowValue()
            m_loading = False
        End Sub

        ''' <summary>
        ''' Loads the unit's ratio and range. Returns False (nothing to show) when the unit does not
        ''' report a Tx ratio.
        ''' </summary>
        Public Function InitData(ByVal p_isActionRequired As Boolean, ByVal p_atdd As CAtddMasterObj,
                                 ByVal p_localName As String, ByVal p_remoteName As String,
                                 ByVal p_isLocalMaster As Boolean, ByVal p_isHssAtdd As Boolean,
                                 ByVal p_isCommandActive As Boolean, ByVal p_readOnly As Boolean) As Boolean
            If p_atdd Is Nothing OrElse Not p_atdd.Supported Then Return False
            m_loading = True
            Try
                m_atdd = p_atdd
                Dim min As Integer = If(p_atdd.Min >= 0, p_atdd.Min, 0)
                Dim max As Integer = If(p_atdd.Max > min, p_atdd.Max, 1000)
                m_track.Minimum = min
                m_track.Maximum = max
                Dim value As Integer = If(p_atdd.Desired >= 0, p_atdd.Desired, p_atdd.Current)
                m_track.Value = Math.Max(min, Math.Min(max, value))
                m_initialValue = m_track.Value
                m_forceSet = p_isActionRequired
                If Not String.IsNullOrEmpty(p_localName) OrElse Not String.IsNullOrEmpty(p_remoteName) Then
                    m_lblSites.Text = If(p_isLocalMaster, p_localName, p_remoteName)
                End If
                IsReadOnly = p_readOnly OrElse m_isReadOnly
                ShowValue()
            Finally
                m_loading = False
            End Try
            Return True
        End Function

        ''' <summary>The chosen ratio becomes the value read from the unit (after a write).</summary>
        Public Sub UpdateInitialValue()
            m_initialValue = m_track.Value
            m_forceSet = False
        End Sub

        ''' <summary>Moves the ratio as a user would (tests and keyboard).</summary>
        Public Sub SetDesiredValue(ByVal p_value As Integer)
            m_track.Value = Math.Max(m_track.Minimum, Math.Min(m_track.Maximum, p_value))
        End Sub
    End Class

End Namespace

Namespace Global.BraveRo.Forms

    ''' <summary>
    ''' The false radar mitigation page of the 2000 series site configuration: which radar types
    ''' the unit ignores, and the radars it detected last.
    ''' </summary>
    Public Class FalseRadarTabItemControl
        Inherits UserControl

        Public Event DirtyChanged As EventHandler

        Private ReadOnly m_types As New Dictionary(Of eFalseRadarType, CheckBox)
        Private ReadOnly m_lvwDetected As New ListView()
        Private m_initialTypes As eFalseRadarType = eFalseRadarType.None
        Private m_loading As Boolean

        Public Property OduReflection As CODUReflectionObj
        Public Property ProductId As CProductID

        Public Sub New()
            Dim grp As New GroupBox() With {.Text = GlobalResource.FalseRadarTitle, .Dock = DockStyle.Top, .Height = 120}
            Dim flow As New FlowLayoutPanel() With {.Dock = DockStyle.Fill}
            For Each t As eFalseRadarType In New eFalseRadarType() {eFalseRadarType.ZeroPulseWidth, eFalseRadarType.Fixed,
                                                                   eFalseRadarType.Variable, eFalseRadarType.Staggered,
                                                                   eFalseRadarType.Long, eFalseRadarType.GENERIC}
                Dim chk As New CheckBox() With {.Text = t.ToString(), .Tag = t, .AutoSize = True}
                AddHandler chk.CheckedChanged, AddressOf OnTypeChanged
                m_types(t) = chk
                flow.Controls.Add(chk)
            Next
            grp.Controls.Add(flow)
            m_lvwDetected.View = View.Details
            m_lvwDetected.Dock = DockStyle.Fill
            m_lvwDetected.Columns.Add("Type", 120)
            m_lvwDetected.Columns.Add("Frequency", 100)
            m_lvwDetected.Columns.Add("Time", 120)
            Me.Controls.Add(m_lvwDetected)
            Me.Controls.Add(grp)
        End Sub

        Private ReadOnly Property Site2000 As CODUSiteReflection2000
            Get
                Return TryCast(OduReflection, CODUSiteReflection2000)
            End Get
        End Property

        ''' <summary>The page is offered when the unit can disable false radar mitigation.</summary>
        Public ReadOnly Property IsFalseRadarEnabled As Boolean
            Get
                Dim p2000 As CProductID2000 = TryCast(ProductId, CProductID2000)
                Return p2000 IsNot Nothing AndAlso p2000.DisableRadarMitigationSupported AndAlso Site2000 IsNot Nothing
            End Get
        End Property

        ''' <summary>The radar types checked on the page.</summary>
        Public ReadOnly Property SelectedTypes As eFalseRadarType
            Get
                Dim value As eFalseRadarType = eFalseRadarType.None
                For Each pair In m_types
                    If pair.Value.Checked Then value = value Or pair.Key
                Next
                Return value
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean
            Get
                Return SelectedTypes <> m_initialTypes
            End Get
        End Property

        ''' <summary>Shows the unit's configured types and its last detected radars.</summary>
        Public Sub InitPageFields()
            m_loading = True
            Try
                m_initialTypes = eFalseRadarType.None
                m_lvwDetected.Items.Clear()
                Dim site As CODUSiteReflection2000 = Site2000
                If site IsNot Nothing AndAlso site.FalseRadarData IsNot Nothing Then
                    m_initialTypes = site.FalseRadarData.RadarsConfiguration
                    For Each info As IRadarDetectedInfo In site.FalseRadarData.LastDetectedRadars
                        Dim item As New ListViewItem(CType(info.Type, eFalseRadarType).ToString())
                        item.SubItems.Add(info.Frequency.ToString())
                        item.SubItems.Add(info.RadarDifferenceTime.ToString())
                        m_lvwDetected.Items.Add(item)
                    Next
                End If
                For Each pair In m_types
                    pair.Value.Checked = (m_initialTypes And pair.Key) = pair.Key
                Next
            Finally
                m_loading = False
            End Try
        End Sub

        ''' <summary>Queues the checked types on the reflection object (the form's apply writes them).</summary>
        Public Function SetDirtyAttributes() As Boolean
            Dim site As CODUSiteReflection2000 = Site2000
            If site Is Nothing Then Return False
            site.SetFalseRadarTypes(CInt(SelectedTypes))
            m_initialTypes = SelectedTypes
            Return True
        End Function

        Private Sub OnTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_loading Then RaiseEvent DirtyChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
