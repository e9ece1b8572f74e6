Imports WmuxWizard
Namespace Global.GarroRel
Partial Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblARAServicesTitle As System.Windows.Forms.Label
    Friend WithEvents cbxARAServices As LanmeraCommonCS.CComboBox
    Friend WithEvents tpService As System.Windows.Forms.TabPage
    Friend WithEvents grpJBLocalSite As System.Windows.Forms.GroupBox
    Friend WithEvents grpJBRemoteSite As System.Windows.Forms.GroupBox
    Friend WithEvents lblJBWarning As LanmeraCommonCS.CLabelNotify
    Friend WithEvents tabCtrlService As System.Windows.Forms.TabControl
    Friend WithEvents tpTDMJitterBuffer As System.Windows.Forms.TabPage
    Friend WithEvents btnJBDefaultLocal As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeLocal As LanmeraCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeLocal As System.Windows.Forms.Label
    Friend WithEvents btnJBDefaultRemote As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeRemote As LanmeraCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeRemote As System.Windows.Forms.Label
End Class
End Namespace
