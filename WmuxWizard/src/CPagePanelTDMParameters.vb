' Builds and reads back a wizard page for TDM trunk settings: per-port TX clock states plus either
' line coding with optional line impedance, or line interface, for the local and remote sites.
' InitPageData drives setup in a fixed order: it rebuilds the port control, prepares the configure
' menu, loads the clock table, shows the line controls that match the trunk type, and only then
' attaches handlers. Toolbar and menu clicks then change clock states on the checked ports through
' the port control. The Friend dirty and desired properties expose the edited values to the caller
' afterwards.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo
Imports WmuxCommonCS.ErrorLogger

Public Class CPagePanelTDMParameters

    Inherits BraveRo.CPagePanel
    Implements IContextHelp


    ''' <summary>
    ''' Flag stored for callers through the Supported property; nothing in this class reads it.
    ''' </summary>
    Private m_isSupported As Boolean = False
    ''' <summary>
    ''' Port grid for TX clock editing, recreated on every InitPageData call; handlers and clock
    ''' values are attached to the current instance.
    ''' </summary>
    Private ctlTDMPorts As ctlTDMPortsTxClock = Nothing
    ''' <summary>
    ''' Clock state per trunk as loaded from the local site, with the IDU-4E value swap applied;
    ''' passed to the port control both to fill it and to look up a port's current value.
    ''' </summary>
    Private m_TxClockCurrentTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates) = Nothing
    ''' <summary>
    ''' Services value used to fill the port control, kept so Select All can pass the same value
    ''' later; it is not reset on reinit and stays zero until a load reaches the ALL_CLOCKS case.
    ''' </summary>
    Private m_desiredServices As Integer
#Region "Constructor"
    Public Sub New(ByRef hook As Object)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UIMethods.ApplyCultureToForm(Me)
        ' The hook must convert to CSubWizardMgr, otherwise CType throws and the page is not
        ' constructed.
        m_pSubWizardMgr = CType(hook, CSubWizardMgr)
        m_disposed = False
    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Help lookups use the control's Name as the key.
    ''' </summary>
    Public ReadOnly Property ContextHelpID() As String Implements IContextHelp.ContextHelpID
        Get
            Return Me.Name
        End Get
    End Property

    ''' <summary>
    ''' Returns only the TX clock load result; failures in the port, menu or line setup are logged
    ''' inside their own methods and do not change the return value.
    ''' </summary>
    Friend Function InitPageData(ByVal p_isServicesDitry As Boolean, ByVal p_desiredServices As Integer, _
                                   ByVal p_desiredTDMType As GlobalConsts.eTrunksType) As Boolean
        Try
            MyBase.InitPageData()
            '======================================================================
            'TxClock
            '======================================================================
            Dim oSuccess As Boolean = False
            ' The port control must exist before InitTxClockData fills it and before AddHandlers
            ' hooks it.
            InitTDMPortsControl()
            InitConfigMenu()

            oSuccess = InitTxClockData(p_isServicesDitry, p_desiredServices)
            InitTDMLineParams(p_desiredTDMType)
            ' Handlers are attached last, so loading initial values runs without
            ' TDMPort_CheckedChanged connected.
            AddHandlers()
            Return oSuccess
        Catch ex As Exception
            ' Any exception is logged and reported as a failed initialization.
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    Public Overrides Function ValidatePageData() As Boolean
        Try
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "Private Members"

    Protected Overrides Sub AddHandlers()
        MyBase.AddHandlers()
        ' Passes the checked-changed callback to the port control, which keeps the configure
        ' button in step with the number of checked ports.
        ctlTDMPorts.AddHandlers(AddressOf TDMPort_CheckedChanged)
    End Sub

    Protected Overrides Sub RemoveHandlers()
        MyBase.RemoveHandlers()
        ctlTDMPorts.RemoveHandlers()
    End Sub

    ''' <summary>
    ''' Port count is the smaller of the two sites' mounted trunk counts; for example, 4 local and 2
    ''' remote give a 2-port grid.
    ''' </summary>
    Private Sub InitTDMPortsControl()
        Try
            Dim numOfPorts As Integer = _
                  Math.Min(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, _
                           Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr)
            ' Disposes the previous grid and clears the panel so a repeated init leaves only one
            ' grid docked.
            If ctlTDMPorts IsNot Nothing Then ctlTDMPorts.Dispose()
            ctlTDMPorts = New ctlTDMPortsTxClock(numOfPorts)
            pnlPorts.Controls.Clear()
            ctlTDMPorts.Dock = DockStyle.Fill
            pnlPorts.Controls.Add(ctlTDMPorts)
            lblMasterClockNotification.Text = GlobalResource.CPagePanelTDMParametersMsg_IndependentClock
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Configure starts disabled and is enabled by TDMPort_CheckedChanged once at least one port is
    ''' checked.
    ''' </summary>
    Private Sub InitConfigMenu()
        Try
            tlsBtnConfigure.Enabled = False
            mnuItmTT.Image = WmuxCommonCS.Properties.Resources.icon_T_T
            mnuItmLR.Image = WmuxCommonCS.Properties.Resources.icon_L_R
            mnuItmRL.Image = WmuxCommonCS.Properties.Resources.icon_R_L
            mnuItmIR.Image = WmuxCommonCS.Properties.Resources.icon_I_R
            mnuItmRI.Image = WmuxCommonCS.Properties.Resources.icon_R_I

            ' The mnu* items mirror the mnuItm* items' image, tag and text; they feed the per-port
            ' context menu, while the mnuItm* items sit under the configure button.
            mnuTT.Image = mnuItmTT.Image
            mnuLR.Image = mnuItmLR.Image
            mnuRL.Image = mnuItmRL.Image
            mnuIR.Image = mnuItmIR.Image
            mnuRI.Image = mnuItmRI.Image

            ' Each item's Tag holds the clock state it applies; mnuItmem_Click and
            ' tlsBtnConfigure_Click both read it.
            mnuItmTT.Tag = GlobalConsts.eTXClockStates.RX2_TX2
            mnuItmLR.Tag = GlobalConsts.eTXClockStates.RX4_TX4
            mnuItmRL.Tag = GlobalConsts.eTXClockStates.RX8_TX8
            mnuItmIR.Tag = GlobalConsts.eTXClockStates.RX16_TX16
            mnuItmRI.Tag = GlobalConsts.eTXClockStates.RX32_TX32

            mnuTT.Tag = mnuItmTT.Tag
            mnuLR.Tag = mnuItmLR.Tag
            mnuRL.Tag = mnuItmRL.Tag
            mnuIR.Tag = mnuItmIR.Tag
            mnuRI.Tag = mnuItmRI.Tag

            mnuTT.Text = mnuItmTT.Text
            mnuLR.Text = mnuItmLR.Text
            mnuRL.Text = mnuItmRL.Text
            mnuIR.Text = mnuItmIR.Text
            mnuRI.Text = mnuItmRI.Text
         Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

   ''' <summary>
   ''' Returns False when the local site has no active service or no TX clock table. If an exception
   ''' is caught, control falls through and the function returns False, the Boolean default.
   ''' </summary>
   Private Function InitTxClockData(ByVal p_isServicesDitry As Boolean, ByVal p_desiredServices As Integer) As Boolean
      Try
         If Link.LocalSiteReflector.ActiveService IsNot Nothing Then

            Dim oSiteService As CARAServiceWrapper = Link.LocalSiteReflector.ActiveService
            If Link.LocalSiteReflector.TXClockTable IsNot Nothing Then
               m_TxClockCurrentTable = Link.LocalSiteReflector.TXClockTable

               '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
               ' If it is IDU-4E, replace the values of 4 and 8, and 16 and 32
               ' a fix for TxClock table (1.13.0)
               '
               If (Link.LocalSiteReflector.MasterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.IDU_4E) Then
                  Dim keyCPE As GlobalConsts.eTrunkIndices
                  ' The keys are copied into an array first, so the loop can reassign values
                  ' without enumerating the list's live key collection.
                  Dim values(Link.LocalSiteReflector.TXClockTable.Keys.Count - 1) As GlobalConsts.eTrunkIndices
                  Link.LocalSiteReflector.TXClockTable.Keys.CopyTo(values, 0)
                  Dim currentState As WmuxCommonCS.GlobalConsts.eTXClockStates

                  ' Swaps paired states for each trunk: RX4_TX4 becomes RX8_TX8 and back, and
                  ' RX16_TX16 becomes RX32_TX32 and back. For example, a trunk at RX16_TX16 is
                  ' shown as RX32_TX32, while RX2_TX2 is left unchanged.
                  For Each keyCPE In values
                     currentState = m_TxClockCurrentTable.Item(keyCPE)

                     If (currentState = GlobalConsts.eTXClockStates.RX4_TX4) Then
                        m_TxClockCurrentTable.Item(keyCPE) = GlobalConsts.eTXClockStates.RX8_TX8
                     ElseIf (currentState = GlobalConsts.eTXClockStates.RX8_TX8) Then
                        m_TxClockCurrentTable.Item(keyCPE) = GlobalConsts.eTXClockStates.RX4_TX4
                     ElseIf (currentState = GlobalConsts.eTXClockStates.RX16_TX16) Then
                        m_TxClockCurrentTable.Item(keyCPE) = GlobalConsts.eTXClockStates.RX32_TX32
                     ElseIf (currentState = GlobalConsts.eTXClockStates.RX32_TX32) Then
                        m_TxClockCurrentTable.Item(keyCPE) = GlobalConsts.eTXClockStates.RX16_TX16
                     End If
                  Next
               End If
            Else
               Return False
            End If

            Dim oTxClockAvailableState As GlobalConsts.eTXClockAvailableStates = Link.LocalSiteReflector.TXClockAvailbaleState
            ' NONE and NO_SERVICE leave the port control without clock values; only ALL_CLOCKS
            ' fills it. In every case the context menu and tooltip are still set up.
            Select Case oTxClockAvailableState

               Case GlobalConsts.eTXClockAvailableStates.NONE

               Case GlobalConsts.eTXClockAvailableStates.NO_SERVICE

               Case GlobalConsts.eTXClockAvailableStates.ALL_CLOCKS
                  ' When services were changed earlier in the wizard, the requested services are
                  ' used; otherwise the site's active services value is used.
                  If p_isServicesDitry Then
                     ctlTDMPorts.InitTxClockValues(p_desiredServices, m_TxClockCurrentTable)
                     m_desiredServices = p_desiredServices
                  Else
                     ctlTDMPorts.InitTxClockValues(oSiteService.ServicesValue, m_TxClockCurrentTable)
                     m_desiredServices = oSiteService.ServicesValue
                  End If
            End Select
            Dim oContexMnuStrip As New ContextMenuStrip
            ' The bound of 4 creates a five-element array, one slot for each clock item.
            oContexMnuStrip.Items.AddRange(New ToolStripItem(4) {mnuTT, mnuLR, mnuRL, mnuIR, mnuRI})
            oContexMnuStrip.RenderMode = ToolStripRenderMode.System
            ctlTDMPorts.SetContextMenu(oContexMnuStrip)
            ' The tooltip text depends on the availability state, so it also explains the NONE and
            ' NO_SERVICE cases where the ports stay unfilled.
            ctlTDMPorts.CreateTooltipMessage(oTxClockAvailableState)
            Return True

         Else
            Return False
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Function


    ''' <summary>
    ''' Shows line coding, plus impedance when supported, for ET1 trunks. For DS3E120 it shows line
    ''' interface when supported, otherwise it hides the group. For any other trunk type the group
    ''' stays visible and the panels keep whatever visibility they had before.
    ''' </summary>
    Private Sub InitTDMLineParams(ByVal p_desiredTDMType As GlobalConsts.eTrunksType)
        Try
            grpLineCode.Visible = True
            Dim isLineInterfaceSupported As Boolean
            If p_desiredTDMType = GlobalConsts.eTrunksType.ET1 Then
                pnlLineCodeInternal.Visible = True

                ' Impedance controls appear when either site supports sync loss; InitLineImpedance
                ' then disables the combo of a site without support.
                Dim isLineImpedance As Boolean = _
                    (Link.LocalProductId.OduSyncLossSupported OrElse _
                     Link.RemoteProductId.OduSyncLossSupported)
                If isLineImpedance Then
                    ' Binding must come before InitLineImpedance, because setting SelectedValue
                    ' depends on the DataSource and ValueMember already being set.
                    BindUiToLineImpedance()
                    pnlLineInterface.Visible = True
                    grpLineCode.Text = GlobalResource.TdmLineCodeAndImpedance
                    InitLineImpedance()
                Else
                    pnlLineInterface.Visible = False
                    grpLineCode.Text = GlobalResource.CPagePanelTDMParametersTxt_grpLineCode
                End If
                InitLineCode()
            ElseIf p_desiredTDMType = GlobalConsts.eTrunksType.DS3E120 Then

                isLineInterfaceSupported = (Link.LocalProductId.LineInterfaceSupported OrElse _
                                               Link.RemoteProductId.LineInterfaceSupported)

                If isLineInterfaceSupported Then
                    ' The same two combo boxes serve both interface and impedance modes; binding
                    ' here replaces their impedance list with the interface list.
                    BindUiToLineInterface()
                    pnlLineCodeInternal.Visible = False
                    pnlLineInterface.Visible = True
                    grpLineCode.Text = GlobalResource.TdmLineInterface
                    InitLineInterface()
                Else
                    grpLineCode.Visible = False
                End If
            End If


        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitLineCode()
        ' Reads the master site's coding. UpdateInitialValue records the baseline that IsDirty
        ' compares against. A value other than B8ZS or AMI leaves both buttons unchanged.
        Select Case Link.MasterSiteReflector.TDMLineCoding
            Case BLConsts.eTDMLineCodings.B8ZS
                rbtnB8ZS.Checked = True
                rbtnB8ZS.UpdateInitialValue(True)
                rbtnAMI.Checked = False
                rbtnAMI.UpdateInitialValue(False)

            Case BLConsts.eTDMLineCodings.AMI
                rbtnAMI.Checked = True
                rbtnAMI.UpdateInitialValue(True)
                rbtnB8ZS.Checked = False
                rbtnB8ZS.UpdateInitialValue(False)
        End Select

    End Sub

    Private Sub InitLineInterface()

        If (Link.LocalSiteReflector.Name IsNot Nothing) Then
            GlobalMethods.SetText(lblInterfaceLocal, Link.LocalSiteReflector.Name)
        End If

        If (Link.RemoteSiteReflector.Name IsNot Nothing) Then
            GlobalMethods.SetText(lblInterfaceRemote, Link.RemoteSiteReflector.Name)
        End If

        ' A supported site shows its stored interface. If that value is not in the bound list,
        ' SelectedValue stays Nothing and the first entry is used. An unsupported site is disabled
        ' on the first entry.
        If Link.LocalProductId.LineInterfaceSupported Then
            cbxInterfaceLocal.Enabled = True
            ' The site reflector must be a CODUSiteReflection2000; otherwise the cast throws and
            ' the exception is logged by InitTDMLineParams.
            cbxInterfaceLocal.SelectedValue = CType(Link.LocalSiteReflector, CODUSiteReflection2000).LineInterface
            If (cbxInterfaceLocal.SelectedValue Is Nothing) Then
                cbxInterfaceLocal.SelectedIndex = 0
            End If
        Else
            cbxInterfaceLocal.Enabled = False
            cbxInterfaceLocal.SelectedIndex = 0
        End If

        If Link.RemoteProductId.LineInterfaceSupported Then
            cbxInterfaceRemote.Enabled = True
            cbxInterfaceRemote.SelectedValue = CType(Link.RemoteSiteReflector, CODUSiteReflection2000). _
                                               LineInterface
            If (cbxInterfaceRemote.SelectedValue Is Nothing) Then
                cbxInterfaceRemote.SelectedIndex = 0
            End If
        Else
            cbxInterfaceRemote.Enabled = False
            cbxInterfaceRemote.SelectedIndex = 0
        End If

        'updates cbxinterface with initial value
        cbxInterfaceRemote.updateInitialValue(cbxInterfaceRemote.Text)
        ' Baselines are taken from the displayed text after selection, so the dirty flags compare
        ' against what was actually shown.
        cbxInterfaceLocal.updateInitialValue(cbxInterfaceLocal.Text)


    End Sub

    Private Sub InitLineImpedance()

        If (Link.LocalSiteReflector.Name IsNot Nothing) Then
            GlobalMethods.SetText(lblInterfaceLocal, Link.LocalSiteReflector.Name)
        End If

        If (Link.RemoteSiteReflector.Name IsNot Nothing) Then
            GlobalMethods.SetText(lblInterfaceRemote, Link.RemoteSiteReflector.Name)
        End If

        ' Same pattern as InitLineInterface, but gated on sync loss support and reading
        ' LineImpedance.
        If Link.LocalProductId.OduSyncLossSupported Then
            cbxInterfaceLocal.Enabled = True
            cbxInterfaceLocal.SelectedValue = CType(Link.LocalSiteReflector, CODUSiteReflection2000).LineImpedance
            If (cbxInterfaceLocal.SelectedValue Is Nothing) Then
                cbxInterfaceLocal.SelectedIndex = 0
            End If
        Else
            cbxInterfaceLocal.Enabled = False
            cbxInterfaceLocal.SelectedIndex = 0
        End If

        If Link.RemoteProductId.OduSyncLossSupported Then
            cbxInterfaceRemote.Enabled = True
            cbxInterfaceRemote.SelectedValue = CType(Link.RemoteSiteReflector, CODUSiteReflection2000) _
                                     .LineImpedance
            If (cbxInterfaceRemote.SelectedValue Is Nothing) Then
                cbxInterfaceRemote.SelectedIndex = 0
            End If
        Else
            cbxInterfaceRemote.Enabled = False
            cbxInterfaceRemote.SelectedIndex = 0
        End If

        'updates cbxinterface with initial value
        cbxInterfaceRemote.updateInitialValue(cbxInterfaceRemote.Text)
        cbxInterfaceLocal.updateInitialValue(cbxInterfaceLocal.Text)

    End Sub


    Private Sub BindUiToLineInterface()

        ' Items expose DisplayValue for the shown text and Mode for SelectedValue, which the
        ' Desired* properties later cast to an enum.
        cbxInterfaceLocal.DisplayMember = "DisplayValue"
        cbxInterfaceLocal.ValueMember = "Mode"
        cbxInterfaceLocal.DataSource = BraveRo.SLineInterface.LineInterfaceList

        cbxInterfaceRemote.DisplayMember = "DisplayValue"
        cbxInterfaceRemote.ValueMember = "Mode"
        cbxInterfaceRemote.DataSource = BraveRo.SLineInterface.LineInterfaceList

    End Sub

    Private Sub BindUiToLineImpedance()
        cbxInterfaceLocal.DisplayMember = "DisplayValue"
        cbxInterfaceLocal.ValueMember = "Mode"
        cbxInterfaceLocal.DataSource = BraveRo.SLineImpedance.LineImpedanceList

        cbxInterfaceRemote.DisplayMember = "DisplayValue"
        cbxInterfaceRemote.ValueMember = "Mode"
        cbxInterfaceRemote.DataSource = BraveRo.SLineImpedance.LineImpedanceList

    End Sub


    ''' <summary>
    ''' Configure is enabled only while at least one port is checked; 0 checked ports disables it.
    ''' </summary>
    Private Sub TDMPort_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oCheckedPortsNumber As Integer = ctlTDMPorts.CheckedPortsNumber
            If oCheckedPortsNumber > 0 Then
                tlsBtnConfigure.Enabled = True
            Else
                tlsBtnConfigure.Enabled = False
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub


   Private Sub tlsBtnConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnConfigure.Click
      Try
         Dim checkedPortsNumber As Integer = ctlTDMPorts.CheckedPortsNumber
         ' With exactly one checked port, the menu item whose Tag matches that port's current
         ' state is highlighted. A return of -1 means no state was found, and nothing is selected.
         If checkedPortsNumber = 1 Then

            Dim oTxClockSelectedValue As GlobalConsts.eTXClockStates
            oTxClockSelectedValue = ctlTDMPorts.GetTxClockSelectedServiceValue(m_TxClockCurrentTable)
            If oTxClockSelectedValue <> -1 Then
               Dim mnuItmSender As ToolStripMenuItem
               For Each mnuItmSender In tlsBtnConfigure.DropDownItems
                  If CType(mnuItmSender.Tag, Integer) = oTxClockSelectedValue Then
                     mnuItmSender.Select()
                     Exit For
                  End If
               Next

            End If
         Else
            ' can't happend
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Applies the clicked item's clock state to the ports the port control has selected; an item
   ''' without a Tag is ignored.
   ''' </summary>
   Private Sub mnuItmem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItmTT.Click, mnuItmLR.Click, mnuItmRL.Click, mnuItmIR.Click, mnuItmRI.Click
      Try
         Dim oSelectedItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
         If (oSelectedItem.Tag IsNot Nothing) Then
            ctlTDMPorts.SetSelectedTxClockValue(CType(oSelectedItem.Tag, GlobalConsts.eTXClockStates))
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try


   End Sub


   Private Sub tlsBtnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnSelectAll.Click
      Try
         ' Passes the services value captured during InitTxClockData, so the selection follows the
         ' same services used to fill the grid.
         ctlTDMPorts.SelectMaxActivated(m_desiredServices)
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

   Private Sub tlsBtnDeselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnDeselect.Click
      ctlTDMPorts.ResetPorts()
   End Sub

#End Region
#Region "Properties"

    Friend Property Supported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal Value As Boolean)
            m_isSupported = Value
        End Set
    End Property
    Friend ReadOnly Property IsTxClockDirty() As Boolean
        Get
            ' Reflects changes made in the port control since its clock values were filled.
            Return ctlTDMPorts.IsDirty
        End Get
    End Property
    Friend ReadOnly Property DesiredTxClockTable() As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates)
        Get

            ' Returns the port control's table as SortedList; the cast throws if it is another
            ' type.
            Return CType(ctlTDMPorts.GetTxClockDesiredTable, SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates))
        End Get
    End Property

    Friend ReadOnly Property IsLineCodeDirty() As Boolean
        Get
            Return (rbtnB8ZS.IsDirty OrElse rbtnAMI.IsDirty)
        End Get

    End Property

    ''' <summary>
    ''' Defaults to B8ZS when neither radio button is checked.
    ''' </summary>
    Friend ReadOnly Property DesiredTDMLineCode() As BLConsts.eTDMLineCodings
        Get
            Dim LineCodeDesiredValue As BLConsts.eTDMLineCodings = BLConsts.eTDMLineCodings.B8ZS

            If rbtnB8ZS.Checked Then
                LineCodeDesiredValue = BLConsts.eTDMLineCodings.B8ZS
            ElseIf rbtnAMI.Checked Then
                LineCodeDesiredValue = BLConsts.eTDMLineCodings.AMI
            End If
            Return LineCodeDesiredValue
        End Get
    End Property

    Friend ReadOnly Property IsLineInterfaceDirty() As Boolean
        Get
            ' Checks the shared combos, so it reports changes in either interface mode or
            ' impedance mode.
            Return (IsLineInterfaceLocalDirty OrElse IsLineInterfaceRemoteDirty)
        End Get

    End Property

    Friend ReadOnly Property IsLineInterfaceLocalDirty() As Boolean
        Get
            Return (cbxInterfaceLocal.IsDirty)
        End Get
    End Property

    Friend ReadOnly Property IsLineInterfaceRemoteDirty() As Boolean
        Get
            Return (cbxInterfaceRemote.IsDirty)
        End Get
    End Property

    Friend ReadOnly Property DesiredTDMLineInterfaceLocal() As BLConsts.eLineInterface
        Get
            ' Reads the same combo as DesiredTDMLineImpedanceLocal; callers must use whichever
            ' property matches the mode InitTDMLineParams set up.
            Return CType(cbxInterfaceLocal.SelectedValue, BLConsts.eLineInterface)
        End Get

    End Property

    Friend ReadOnly Property DesiredTDMLineInterfaceRemote() As BLConsts.eLineInterface
        Get
            ' The remote combo is shared the same way, so this value is meaningful only in
            ' interface mode.
            Return CType(cbxInterfaceRemote.SelectedValue, BLConsts.eLineInterface)
        End Get

    End Property

    Friend ReadOnly Property DesiredTDMLineImpedanceLocal() As BLConsts.eLineImpedance
        Get
            ' Meaningful only when the combo was bound to the impedance list for an ET1 trunk.
            Return CType(cbxInterfaceLocal.SelectedValue, BLConsts.eLineImpedance)
        End Get

    End Property

    Friend ReadOnly Property DesiredTDMLineImpedanceRemote() As BLConsts.eLineImpedance
        Get
            ' Remote counterpart of the local impedance value, taken from the shared remote combo.
            Return CType(cbxInterfaceRemote.SelectedValue, BLConsts.eLineImpedance)
        End Get

    End Property

#End Region

End Class
