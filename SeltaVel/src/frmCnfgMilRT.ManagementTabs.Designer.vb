Partial Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControlManagement As System.Windows.Forms.TabControl
    Friend WithEvents tpNetworkParams As System.Windows.Forms.TabPage
    Friend WithEvents tpVLAN As System.Windows.Forms.TabPage
    Friend WithEvents lvwListeners As WmuxSnmpMng.ListViewSNMP
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
End Class
