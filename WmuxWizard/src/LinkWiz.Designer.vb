Partial Class LinkWiz
    Inherits System.Windows.Forms.Form

    Friend WithEvents WizardControl As Global.WizardControl.Wizard
    Friend WithEvents icoTDMEvaluation As PictureBox
    Friend WithEvents wpHSS As Global.WizardControl.WizardPage
    Friend WithEvents wpTDMBackup As Global.WizardControl.WizardPage
    Friend WithEvents wpBRS As Global.WizardControl.WizardPage
    Friend WithEvents pnlServiceWiz As WmuxCommonCS.PanelEx
    Friend WithEvents pnlServiceIcon As Panel
    Friend WithEvents lblARALinkDistanceValues As Label
    Friend WithEvents lblARADistanceTitle As Label
    Friend WithEvents cbxARARates As WmuxCommonCS.CComboBox
    Friend WithEvents lblARARateTitle As Label
    Friend WithEvents lblARAServicesTitle As Label
    Friend WithEvents cbxARAServices As WmuxCommonCS.CComboBox
    Friend WithEvents tpService As TabPage
    Friend WithEvents tabCtrlService As TabControl
    Friend WithEvents tpTDMJitterBuffer As TabPage
End Class
