' Configures a device through this dialog: the constructor localises captions and tooltips and
' sizes the navigation tree, and the protocol and VLAN methods copy edited controls into
' m_GSSReflectionObjRef and push them with setObjData. Each control keeps a baseline value through
' UpdateInitialValue, and IsDirty compares against it, so baselines are reset only after a
' successful write and a failed write stays dirty for the next apply. InitProtocolData needs
' m_GSSReflectionObjRef already populated before it can seed the Telnet checkbox. Option Compare
' Text makes the string comparison in the constructor case-insensitive.
Option Compare Text

Imports Caliburn.Micro
Imports LogoFX.Core
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxDALIntefaces
Imports WmuxMVCControllersLogic.CfgSiteManager
Imports BrireNor.WinForm
Imports BraveRo
Imports BraveRo.Interfaces
Imports BraveRo.UIMethods
Imports System.Security.Permissions
Imports System.Security.Principal


Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

    Private m_WaitingTime As Integer = HSS_POLL_TIMER_INTERVAL
    Private m_showPB As Boolean = False
    Private m_isCanceled As Boolean = False
    Private m_IP_Params_Changed_Version_No_Reset As Boolean = False
    Private m_firstTimRefreshedData As Boolean = False
    Private m_refreshFailedWasNotified As Boolean = False
    Private m_encryptedMACAddress As String = ""
    Private m_blockApply As Boolean = False
    Private m_isHSSEnabled As Boolean = False
    Private m_isHSSInit As Boolean = False
    Private m_setPhaseRequired As Boolean = True
    Private m_Loaded As Boolean = False
    Private m_BackupRestoreStatus As String = String.Empty
    Private m_BackupRestoreIcon As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.None
    ''' <summary>
    ''' Last VLAN ID written successfully, or 0 when the ID box is empty; UpdateVLANIdCurrentMember
    ''' sets it after each successful VLAN write.
    ''' </summary>
    Private m_vlanIdCurrent As Integer = 0
    ''' <summary>
    ''' Until this is True, toggling the VLAN checkbox leaves the enabled state and error marks of
    ''' the ID and priority boxes untouched.
    ''' </summary>
    Private m_VLANInitiated As Boolean = False

    Private Delegate Sub AsynchResponseUIArrivedHandler(ByVal sender As Object, ByVal p_snmpResponse As WmuxCommonCS.ResponseEventArgs)

    ''' <summary>
    ''' All setup runs inside one Try, so an exception at any step is logged and skips the rest; for
    ''' example m_isSWUOpen would then keep its default.
    ''' </summary>
    Public Sub New(ByVal p_isSWUOpen As Boolean, ByVal trapViewer As BraveRo.Interfaces.ICtlTrapsViewer)
        Try
            InitializeComponent()

            m_settings = IoC.Get(Of IRuntimeSettings)()
            UIMethods.ApplyCultureToForm(Me)

            m_ctlTrapsViewer = trapViewer

            Information.SetToolTip(lvwListeners, GlobalResource.frmSiteTxtTrapTableTooltip)
            Information.SetToolTip(grpHSSRFPStatus, GlobalResource.frmSiteTxtRfpStatusTooltip)

            cmnuRestoreFull.Text = GlobalResource.genMenuFullRestore
            cmnuRestoreConfig.Text = GlobalResource.genMenuConfigurationRestore

            ' Prepends exactly nine spaces to the caption; a four-character caption becomes
            ' thirteen characters wide.
            grpVLAN.Text = grpVLAN.Text.PadLeft(9 + grpVLAN.Text.Length)

            HSSRFPStatus.VisibleRFPTable = True

            InitTabPageName()
            InitTreeViewNodesTexts(tvwNavigation.Nodes)
            SetEntries()

            m_encryptedMACAddress = ""
            m_blockApply = False

            ' The last top-level node is matched case-insensitively against the resource text; its
            ' last child is scrolled into view and the tree height is set to fit every node. For
            ' example, 12 nodes at an item height of 16 give 192 pixels.
            If tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = GlobalResource.frmOptionsTxt_TP2 Then
                tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
                tvwNavigation.Select()
                Dim nodeCount As Integer = tvwNavigation.GetNodeCount(True)
                ' GetNodeCount(True) counts nested nodes whether or not they are expanded, so the
                ' later ExpandAll does not change this height.
                tvwNavigation.Height = tvwNavigation.ItemHeight * nodeCount
            End If

            tvwNavigation.ExpandAll()

            m_Regional = New CRegional(GlobalConsts.SeltaVelName, GlobalConsts.WmuxCompany)
            m_isSWUOpen = p_isSWUOpen
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    Public Sub InitProtocolData()
        Try
            chkTelnetProtocol.Enabled = True
            chkTelnetProtocol.Checked = m_GSSReflectionObjRef.TelnetOn

            ' Records the loaded state as the baseline, so IsDirty is False until the user toggles
            ' the box.
            chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)

        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without touching the device when the checkbox is unchanged; after a failed
    ''' write or an exception it returns False and the box stays dirty.
    ''' </summary>
    Private Function SetTelnetOn() As Boolean
        Try
            If Not chkTelnetProtocol.IsDirty Then
                Return True
            End If

            m_GSSReflectionObjRef.TelnetOn = chkTelnetProtocol.Checked

            Dim _setSuccess As Boolean = m_GSSReflectionObjRef.setObjData()

            If _setSuccess Then
                chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)
            End If

            Return _setSuccess
        Catch _excp As Exception
            ErrorLogger.addToLog(_excp.StackTrace, _excp.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' gets the vlan id ,priority from the frequency options tab
    ''' and sets them in the device refelction object(m_GSSReflectionObjRef)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetVLANValues() As Boolean
        Try
            Dim _setSuccess As Boolean = True

            ' With no reflection object there is nothing to write, and the apply is reported as
            ' failed.
            If m_GSSReflectionObjRef Is Nothing Then
                Return False
            End If

            ' When the enable state itself changed, ID and priority are written together in one
            ' setObjData; disabling writes 0 for both and empties the boxes.
            If m_VLANEnabled.IsDirty Then
                If m_VLANEnabled.Checked Then
                    ' Convert.ToInt32 throws FormatException on empty or non-numeric text; the
                    ' Catch below logs it and returns False before anything is written.
                    m_GSSReflectionObjRef.VLANIdValue = Convert.ToInt32(m_VLANId.Text)
                    m_GSSReflectionObjRef.VLANPriorityValue = Convert.ToInt32(m_VLANPriority.Text)
                Else
                    m_GSSReflectionObjRef.VLANIdValue = 0
                    m_GSSReflectionObjRef.VLANPriorityValue = 0
                    m_VLANId.Text = String.Empty
                    m_VLANPriority.Text = String.Empty
                End If

                _setSuccess = m_GSSReflectionObjRef.setObjData()

                If _setSuccess Then
                    ' used for reload the current vlanId value
                    m_VLANId.UpdateInitialValue(m_VLANId.Text)
                    m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)
                    m_VLANEnabled.UpdateInitialValue(m_VLANEnabled.Checked)

                    ' used for reload the current vlanId value
                    Me.UpdateVLANIdCurrentMember()
                End If
            Else
                ' the check state not changed
                If m_VLANId.IsDirty AndAlso (m_VLANEnabled.Checked = True) Then
                    m_GSSReflectionObjRef.VLANIdValue = Convert.ToInt32(m_VLANId.Text)

                    _setSuccess = m_GSSReflectionObjRef.setObjData()

                    If _setSuccess Then
                        ' used for reload the current vlanId value
                        m_VLANId.UpdateInitialValue(m_VLANId.Text)

                        ' used for reload the current vlanId value
                        Me.UpdateVLANIdCurrentMember()
                    End If
                End If

                ' With both ID and priority edited, setObjData runs twice and the returned result
                ' fails if either write failed.
                If m_VLANPriority.IsDirty AndAlso (m_VLANEnabled.Checked = True) Then
                    m_GSSReflectionObjRef.VLANPriorityValue = Convert.ToInt32(m_VLANPriority.Text)

                    If m_GSSReflectionObjRef.setObjData() Then
                        m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)
                    Else
                        _setSuccess = False
                    End If
                End If
            End If

            Return _setSuccess
        Catch _excp As Exception
            ErrorLogger.addToLog(_excp.StackTrace, _excp.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Enables the ID and priority boxes only while VLAN is checked, and clears any error marks on
    ''' them on every toggle.
    ''' </summary>
    Private Sub m_VLANEnabled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_VLANEnabled.CheckedChanged
        Try
            If m_VLANInitiated Then
                m_VLANId.Enabled = m_VLANEnabled.Checked
                m_VLANPriority.Enabled = m_VLANEnabled.Checked

                epCfg.SetError(m_VLANId, "")
                epCfg.SetError(m_VLANPriority, "")
            End If

        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Both callers run right after a successful write whose text was already converted, so the
    ''' conversion here uses that same text; for example "100" gives 100, and the cleared text in
    ''' the disable branch gives 0.
    ''' </summary>
    Private Sub UpdateVLANIdCurrentMember()
        If String.IsNullOrEmpty(m_VLANId.Text) Then
            m_vlanIdCurrent = 0
        Else
            m_vlanIdCurrent = Convert.ToInt32(m_VLANId.Text)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all the listed labels and the factory-settings box: it casts the sender
    ''' to Control and requests focus for it.
    ''' </summary>
    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSnmpCommunities.MouseClick, txtFactorySettings.MouseClick, lblHSSChannelBandwidth.MouseClick, lblSysName.MouseClick, lblSysDescription.MouseClick, lblSysObjectID.MouseClick, lblSysContact.MouseClick, lblSysUpTime.MouseClick, lblSysLocation.MouseClick, lblSubnetMask.MouseClick, lblIPAddress.MouseClick, lblDefaultGateway.MouseClick, lblVLANPriority.MouseClick, lblVLANId.MouseClick, lblDT.MouseClick, lblOffset.MouseClick, lblNTPAddress.MouseClick
        CType(sender, Control).Focus()
    End Sub
End Class
