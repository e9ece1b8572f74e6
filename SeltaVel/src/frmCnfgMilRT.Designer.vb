Partial Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

    Private WithEvents m_frmLinkPassword As WmuxWizard.frmLinkPassword

    Private WithEvents frmHostIpInstance As frmHostIP

    Friend WithEvents mnuHelp As MenuItem
    Friend WithEvents mnuAppHelp As MenuItem
    Private WithEvents chbIDUDetectionEnabled As WmuxCommonCS.CCheckBox
    Friend WithEvents tpAdvServices As System.Windows.Forms.TabPage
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
End Class
