Partial Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblNumberOfTimeSlots As System.Windows.Forms.Label
    Friend WithEvents tabsSite As System.Windows.Forms.TabControl
    Friend WithEvents tpSystem As System.Windows.Forms.TabPage
    Friend WithEvents tpAirInterface As System.Windows.Forms.TabPage
    Friend WithEvents tpInventory As System.Windows.Forms.TabPage
    Friend WithEvents tpManagement As System.Windows.Forms.TabPage
    Friend WithEvents tpDTClock As System.Windows.Forms.TabPage
    Friend WithEvents tbOperations As System.Windows.Forms.ToolBar
    Friend WithEvents tpAdvEthernet As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
