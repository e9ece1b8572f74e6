Partial Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region " Wind. Form. Designer generated code "

    Friend WithEvents mnuActionsBuzzer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActionsInstallationMode As System.Windows.Forms.MenuItem
    Friend WithEvents tbbSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lineTab As WmuxCommonCS.Line
    Friend WithEvents txtFactorySettings As System.Windows.Forms.Label
    Friend WithEvents pnlSep1 As System.Windows.Forms.Panel
    Friend WithEvents grpFrequency As System.Windows.Forms.GroupBox
    Friend WithEvents cbxChannel As WmuxCommonCS.CComboBox
    Friend WithEvents cmbCBWValues As WmuxCommonCS.CComboBox
    Friend WithEvents lblCBWName As System.Windows.Forms.Label
    Friend WithEvents lblCBWValue As System.Windows.Forms.Label
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents lblSSID As System.Windows.Forms.Label
    Friend WithEvents txtSSId As WmuxCommonCS.CTextBox
    Friend WithEvents lblRthPL4 As System.Windows.Forms.Label
    Friend WithEvents lblRthPL2 As System.Windows.Forms.Label
    Friend WithEvents lblRthPL3 As System.Windows.Forms.Label
    Friend WithEvents lblRthPL1 As System.Windows.Forms.Label
    Friend WithEvents cmbEAIInput3Mode As WmuxCommonCS.CComboBox
    Friend WithEvents cmbEAIInput4Mode As WmuxCommonCS.CComboBox
    Friend WithEvents lblEAI3CurrentStatus As System.Windows.Forms.Label
    Friend WithEvents lblEAI4CurrentStatus As System.Windows.Forms.Label
    Friend WithEvents txtEAIInput4Text As WmuxCommonCS.CTextBox
    Friend WithEvents txtEAIInput3Text As WmuxCommonCS.CTextBox
    Friend WithEvents lblEAIInput3 As System.Windows.Forms.Label
    Friend WithEvents lblEAIInput4 As System.Windows.Forms.Label
    Friend WithEvents tpHubSiteSync As System.Windows.Forms.TabPage
    Friend WithEvents tpAdvRadar As System.Windows.Forms.TabPage
    Friend WithEvents grpHSSStates As System.Windows.Forms.GroupBox
    Friend WithEvents grpHSSCurrentStatus As System.Windows.Forms.GroupBox
    Friend WithEvents lblHSSNotify As WmuxCommonCS.CLabelNotify
    Friend WithEvents tpNotSupported As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMIR As WmuxCommonCS.PanelEx
    Friend WithEvents lblMIRTitle As System.Windows.Forms.Label
    Friend WithEvents cbxMIR As WmuxCommonCS.CComboBox
    Friend WithEvents grpMIR As System.Windows.Forms.GroupBox
    Friend WithEvents udSpecificMIR As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHSSChannelBandwidth As System.Windows.Forms.Label
    Friend WithEvents grpHSSRFPStatus As System.Windows.Forms.GroupBox
    Friend WithEvents HSSRFPStatus As BraveRo.ctlHSSRFPStatus
    Friend WithEvents TabControlManagement As System.Windows.Forms.TabControl
    Friend WithEvents tpNetworkParams As System.Windows.Forms.TabPage
    Friend WithEvents tpVLAN As System.Windows.Forms.TabPage
    Friend WithEvents lvwListeners As WmuxSnmpMng.ListViewSNMP
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlTrapDestination As WmuxCommonCS.PanelEx
    Friend WithEvents pnlLinkLockSite As WmuxCommonCS.PanelEx
#End Region

End Class
