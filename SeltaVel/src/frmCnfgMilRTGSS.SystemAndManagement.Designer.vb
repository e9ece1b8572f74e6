Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.MenuItem
    Friend WithEvents pnlInventory As System.Windows.Forms.Panel
    Friend WithEvents ctxRestore As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuRestoreFull As WmuxCommonCS.CMenuItem
    Friend WithEvents cmnuRestoreConfig As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuRestoreFull As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestoreConfig As System.Windows.Forms.MenuItem
    Friend WithEvents lblpbRetrievingData As System.Windows.Forms.Label
    Friend WithEvents pbRetrievingData As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlSystemSite As WmuxCommonCS.PanelEx
    Friend WithEvents lblSysName As System.Windows.Forms.Label
    Friend WithEvents txtSysName As WmuxCommonCS.CTextBox
    Friend WithEvents lblSysDescription As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblObjectID As System.Windows.Forms.Label
    Friend WithEvents lblSysObjectID As System.Windows.Forms.Label
    Friend WithEvents lblSysContact As System.Windows.Forms.Label
    Friend WithEvents txtSysContact As WmuxCommonCS.CTextBox
    Friend WithEvents lblUpTime As System.Windows.Forms.Label
    Friend WithEvents lblSysUpTime As System.Windows.Forms.Label
    Friend WithEvents lblSysLocation As System.Windows.Forms.Label
    Friend WithEvents txtSysLocation As WmuxCommonCS.CTextBox
    Friend WithEvents pnlIpSite As WmuxCommonCS.PanelEx
    Friend WithEvents lblSubnetMask As System.Windows.Forms.Label
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtFirstIp As WmuxCommonCS.ctlIPAddress
    Friend WithEvents txtFirstGateway As WmuxCommonCS.ctlIPAddress
    Friend WithEvents txtFirstSubnetMask As WmuxCommonCS.ctlIPAddress
    Friend WithEvents lblDefaultGateway As System.Windows.Forms.Label
    Friend WithEvents pnlVlanSite As WmuxCommonCS.PanelEx
    Friend WithEvents grpVLAN As System.Windows.Forms.GroupBox
    Private WithEvents m_VLANEnabled As WmuxCommonCS.CCheckBox
    Private WithEvents m_VLANPriority As WmuxCommonCS.NumericalTextBox
    Friend WithEvents lblVLANPriority As System.Windows.Forms.Label
    Private WithEvents m_VLANId As WmuxCommonCS.NumericalTextBox
    Friend WithEvents lblVLANId As System.Windows.Forms.Label
    Friend WithEvents tpProtocol As System.Windows.Forms.TabPage
    Friend WithEvents pnlDateTimeSite As WmuxCommonCS.PanelEx
    Friend WithEvents Line2 As WmuxCommonCS.Line
    Friend WithEvents lblDateTime As WmuxSnmpMng.LabelSNMP
    Friend WithEvents lblDT As System.Windows.Forms.Label
    Friend WithEvents btnChangeDateTimeClock As System.Windows.Forms.Button
    Friend WithEvents lblOffsetHM As System.Windows.Forms.Label
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblNTPAddress As System.Windows.Forms.Label

End Class
