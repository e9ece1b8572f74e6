' Two BraveRo designer controls that no part declares, written from their callers (026
' CPagePanelServices and CPagePanelAntennaGain2000; 011 names them too): ListViewFixedHeaders and
' ctlTxRatioConfig. They keep the namespace the designers give them.
Imports WmuxCommonCS
Imports WmuxDALCommon

Namespace Global.BraveRo

    ''' <summary>
    ''' A details list view whose column widths can be locked (LockColumnSize) and which paints
    ''' double buffered once killFlicking has been called.
    ''' </summary>
    Public Class ListViewFixedHeaders
        Inherits ListView

        Private m_lockColumnSize As Boolean

        Public Property LockColumnSize() As Boolean
            Get
                Return m_lockColumnSize
            End Get
            Set(ByVal value As Boolean)
                m_lockColumnSize = value
            End Set
        End Property

        Public Sub killFlicking()
            Me.DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnColumnWidthChanging(ByVal e As ColumnWidthChangingEventArgs)
            If m_lockColumnSize Then
                e.Cancel = True
                e.NewWidth = Me.Columns(e.ColumnIndex).Width
            End If
            MyBase.OnColumnWidthChanging(e)
        End Sub
    End Class

    ''' <summary>
    ''' The Tx ratio (ATDD) setting of a link: a track bar over the master's ratio range in tenths of a
    ''' percent (500 is the even 50/50 split), with the master and slave shares shown beside it.
    ''' DesiredValue is -1 while nothing is loaded; IsDirty compares it with the value last taken
    ''' as initial (InitData, UpdateInitialValue).
    ''' </summary>
    Public Class ctlTxRatioConfig
        Inherits UserControl

        Private Const TX_MAX_VALUE As Integer = 1000

        Private ReadOnly m_trackBar As New TrackBar()
        Private ReadOnly m_lblLocal As New Label()
        Private ReadOnly m_lblRemote As New Label()
        Private m_atdd As CAtddMasterObj
        Private m_initialValue As Integer = -1
        Private m_loaded As Boolean
        Private m_isLocalMaster As Boolean = True
        Private m_localName As String = String.Empty
        Private m_remoteName As String = String.Empty
        Private m_forceSet As Boolean
        Private m_isReadOnly As Boolean

        Public Sub New()
            m_trackBar.SetBounds(4, 4, 260, 45)
            m_trackBar.TickStyle = TickStyle.BottomRight
            m_lblLocal.SetBounds(4, 52, 130, 16)
            m_lblRemote.SetBounds(136, 52, 130, 16)
            Me.Controls.AddRange(New Control() {m_trackBar, m_lblLocal, m_lblRemote})
            Me.Size = New Size(270, 72)
            AddHandler m_trackBar.ValueChanged, AddressOf TrackBar_ValueChanged
        End Sub

        ''' <summary>Set when the ratio must be written even if unchanged (the services page sets it).</summary>
        Public Property ForceSet() As Boolean
            Get
                Return m_forceSet
            End Get
            Set(ByVal value As Boolean)
                m_forceSet = value
            End Set
        End Property

        Public Property IsReadOnly() As Boolean
            Get
                Return m_isReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_isReadOnly = value
                m_trackBar.Enabled = Not value
            End Set
        End Property

        Public ReadOnly Property DesiredValue() As Integer
            Get
                If Not m_loaded Then
                    Return -1
                End If
                Return m_trackBar.Value
            End Get
        End Property

        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return m_loaded AndAlso DesiredValue <> m_initialValue
            End Get
        End Property

        Public Sub ResetData()
            m_loaded = False
            m_atdd = Nothing
            m_initialValue = -1
            m_forceSet = False
            m_lblLocal.Text = String.Empty
            m_lblRemote.Text = String.Empty
        End Sub

        ''' <summary>
        ''' Loads the ratio range and the desired ratio of the master. Returns True when the unit
        ''' supports a Tx ratio, so that the caller shows the control.
        ''' </summary>
        Public Function InitData(ByVal p_actionRequired As Boolean, ByVal p_atdd As CAtddMasterObj, ByVal p_localName As String, _
                                 ByVal p_remoteName As String, ByVal p_isLocalMaster As Boolean, ByVal p_hssAtddEnabled As Boolean, _
                                 ByVal p_atddCommandActive As Boolean, ByVal p_readOnly As Boolean) As Boolean
            Try
                If p_atdd Is Nothing OrElse Not p_atdd.Supported Then
                    Return False
                End If
                m_atdd = p_atdd
                m_localName = p_localName
                m_remoteName = p_remoteName
                m_isLocalMaster = p_isLocalMaster
                m_trackBar.Minimum = Math.Max(0, p_atdd.Min)
                m_trackBar.Maximum = Math.Max(m_trackBar.Minimum, Math.Min(TX_MAX_VALUE, p_atdd.Max))
                m_trackBar.TickFrequency = Math.Max(1, (m_trackBar.Maximum - m_trackBar.Minimum) \ 10)
                Dim desired As Integer = p_atdd.Desired
                If desired < m_trackBar.Minimum OrElse desired > m_trackBar.Maximum Then
                    desired = Math.Min(Math.Max(CAtddMasterObj.ATDD_DEFAULT_RATIO, m_trackBar.Minimum), m_trackBar.Maximum)
                End If
                m_trackBar.Value = desired
                m_loaded = True
                ' When an action is required (installation), the shown ratio counts as a change.
                m_initialValue = If(p_actionRequired, -1, desired)
                IsReadOnly = p_readOnly
                UpdateLabels()
                Return True
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
            Return False
        End Function

        ''' <summary>The present ratio becomes the one IsDirty compares with.</summary>
        Public Sub UpdateInitialValue()
            m_initialValue = DesiredValue
            m_forceSet = False
        End Sub

        ''' <summary>
        ''' True when the chosen ratio lies outside the sub-limits that every channel bandwidth
        ''' allows; p_param then names the allowed range.
        ''' </summary>
        Public Function IsOutsideSubLimits(ByRef p_param As String) As Boolean
            If m_atdd Is Nothing OrElse Not m_loaded OrElse Not m_atdd.DrawSubLimits Then
                Return False
            End If
            Dim value As Integer = DesiredValue
            If value < m_atdd.SubMin OrElse value > m_atdd.SubMax Then
                p_param = String.Format("{0:0.0} - {1:0.0}", m_atdd.SubMin / 10.0, m_atdd.SubMax / 10.0)
                Return True
            End If
            Return False
        End Function

        Private Sub TrackBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            UpdateLabels()
        End Sub

        Private Sub UpdateLabels()
            If Not m_loaded Then
                Return
            End If
            Dim master As Double = m_trackBar.Value / 10.0
            Dim slave As Double = (TX_MAX_VALUE - m_trackBar.Value) / 10.0
            Dim localShare As Double = If(m_isLocalMaster, master, slave)
            Dim remoteShare As Double = If(m_isLocalMaster, slave, master)
            m_lblLocal.Text = String.Format("{0} {1:0.0}%", m_localName, localShare).Trim()
            m_lblRemote.Text = String.Format("{0} {1:0.0}%", m_remoteName, remoteShare).Trim()
        End Sub
    End Class

End Namespace
