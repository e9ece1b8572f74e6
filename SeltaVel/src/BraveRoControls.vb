' Written for the build: the BraveRo controls that 011's designers and forms create and that no
' part declares. They keep the BraveRo namespace the designers name, and
' hold only the members that 011 calls. ListViewFixedHeaders is 026's (WmuxWizard/src/
' BraveRoControls.vb); ctlTxRatioConfig is 025's (BraveRo/src/ctlTxRatioConfig.cs).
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
