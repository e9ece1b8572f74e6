Imports WmuxCommonCS

Partial Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Finalize()
                If Not components Is Nothing Then
                    components.Dispose()
                End If
                MyBase.Dispose(disposing)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnChangeCommunity As System.Windows.Forms.Button
    Friend WithEvents btnChangeLinkPassword As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpCommunity As System.Windows.Forms.GroupBox
    Friend WithEvents grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents grpLinkPassword As System.Windows.Forms.GroupBox
    Friend WithEvents grpTrapDestination As System.Windows.Forms.GroupBox
    Friend WithEvents lblSnmpCommunities As System.Windows.Forms.Label
    Friend WithEvents lblLinkPassword As System.Windows.Forms.Label
    Friend WithEvents pnlCommunitySite As PanelEx
    Friend WithEvents pnlLinkPasswordSite As PanelEx
    Friend WithEvents sfdSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Information As System.Windows.Forms.ToolTip
    Friend WithEvents tpSecurity As System.Windows.Forms.TabPage
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents udSpecific As CNumericUpDown
    Friend WithEvents epCfg As System.Windows.Forms.ErrorProvider
    Friend WithEvents CommonDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblNumberOfTimeSlots As System.Windows.Forms.Label
    Friend WithEvents tabsSite As System.Windows.Forms.TabControl
    Friend WithEvents TimerAfterReset As System.Windows.Forms.Timer
    Friend WithEvents tpSystem As System.Windows.Forms.TabPage
    Friend WithEvents tpAirInterface As System.Windows.Forms.TabPage
    Friend WithEvents tpInventory As System.Windows.Forms.TabPage
    Friend WithEvents tpManagement As System.Windows.Forms.TabPage
    Friend WithEvents tpDTClock As System.Windows.Forms.TabPage
    Friend WithEvents tmrDTClock As System.Windows.Forms.Timer
    Friend WithEvents tbOperations As System.Windows.Forms.ToolBar
    Friend WithEvents tbbtnBackup As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnRestore As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnBuzzer As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnInstallationMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblNavigation As LabelGradient
    Friend WithEvents Line3 As Line
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblPorttitle1 As System.Windows.Forms.Label
    Friend WithEvents lblPorttitle2 As System.Windows.Forms.Label
    Friend WithEvents lblPorttitle3 As System.Windows.Forms.Label
    Friend WithEvents txtAging As NumericalTextBox
    Friend WithEvents optODUModeHub As CRadioButton
    Friend WithEvents lblODUMode As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optODUModeBridge As CRadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tpAdvEthernet As System.Windows.Forms.TabPage
    Friend WithEvents pnlEAI As PanelEx
    Friend WithEvents grpEAI As System.Windows.Forms.GroupBox
    Friend WithEvents cmbEAIInput1Mode As CComboBox
#End Region 'Windows Form Designer generated code
End Class
