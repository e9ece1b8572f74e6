Partial Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpLinkLock As System.Windows.Forms.GroupBox
    Friend WithEvents chkLinkLock As WmuxCommonCS.CCheckBox
    Friend WithEvents tpTxPowerAntenna As System.Windows.Forms.TabPage
    Friend WithEvents pbxLinkLockIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pnlOpMode As System.Windows.Forms.Panel
    Friend WithEvents btnAvailableChannelsConfig As System.Windows.Forms.Button
    Friend WithEvents lblAvailableChannels As System.Windows.Forms.Label
    Friend WithEvents lblActivateNotification As WmuxCommonCS.CLabelNotify
    Friend WithEvents rbtnSlave As WmuxCommonCS.CRadioButton
    Friend WithEvents rbtnMaster As WmuxCommonCS.CRadioButton
    Friend WithEvents lblOpMode As System.Windows.Forms.Label
    Friend WithEvents pnlOpModeHelper As System.Windows.Forms.Panel
    Friend WithEvents pnlInstallParams As System.Windows.Forms.Panel
    Friend WithEvents mnuActionsBuzzerAuto As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActionsBuzzerOn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActionsBuzzerOff As System.Windows.Forms.MenuItem
    Friend WithEvents ctxBuzzer As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuBtnBuzzerAuto As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuBtnBuzzerOn As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuBtnBuzzerOff As System.Windows.Forms.MenuItem
End Class
