Imports WmuxCommonCS

Partial Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmbEAIInput2Mode As WmuxCommonCS.CComboBox
    Friend WithEvents lblEAICurrentState As System.Windows.Forms.Label
    Friend WithEvents lblEAI1CurrentStatus As System.Windows.Forms.Label
    Friend WithEvents lblEAI2CurrentStatus As System.Windows.Forms.Label
    Friend WithEvents txtEAIInput2Text As WmuxCommonCS.CTextBox
    Friend WithEvents txtEAIInput1Text As WmuxCommonCS.CTextBox
    Friend WithEvents lblEAIText As System.Windows.Forms.Label
    Friend WithEvents lblEAIPorts As System.Windows.Forms.Label
    Friend WithEvents lblEAIMode As System.Windows.Forms.Label
    Friend WithEvents lblEAIInput1 As System.Windows.Forms.Label
    Friend WithEvents lblEAIInput2 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlConnections As WmuxCommonCS.PanelEx
    Friend WithEvents pnlODUMode As WmuxCommonCS.PanelEx
    Friend WithEvents cbxFMPort3 As WmuxCommonCS.CComboBox
    Friend WithEvents cbxDesiredPort3 As WmuxCommonCS.CComboBox
    Friend WithEvents cbxFMPort1 As WmuxCommonCS.CComboBox
    Friend WithEvents cbxFMPort2 As WmuxCommonCS.CComboBox
    Friend WithEvents lblPort3 As System.Windows.Forms.Label
    Friend WithEvents lblOperatingPort3 As System.Windows.Forms.Label
    Friend WithEvents lblPort1 As System.Windows.Forms.Label
    Friend WithEvents lblPort2 As System.Windows.Forms.Label
    Friend WithEvents cbxDesiredPort1 As WmuxCommonCS.CComboBox
    Friend WithEvents cbxDesiredPort2 As WmuxCommonCS.CComboBox
    Friend WithEvents lblOperatingPort1 As System.Windows.Forms.Label
    Friend WithEvents lblOperatingPort2 As System.Windows.Forms.Label
    Friend WithEvents grpConnections As WmuxCommonCS.GroupBoxEx
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents tvwNavigation As System.Windows.Forms.TreeView
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents tpAdvExtAlarms As System.Windows.Forms.TabPage
    Friend WithEvents grpBridge As System.Windows.Forms.GroupBox
    Friend WithEvents lblAdvanced As System.Windows.Forms.Label
    Friend WithEvents tpAdvOperations As System.Windows.Forms.TabPage
    Friend WithEvents pnlAdvancedOperations As WmuxCommonCS.PanelEx
    Friend WithEvents grpAdvancedOperations As System.Windows.Forms.GroupBox
    Friend WithEvents btnBackToFactory As System.Windows.Forms.Button
    Friend WithEvents mnuGeneral As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFileBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRestore As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActions As System.Windows.Forms.MenuItem
End Class
