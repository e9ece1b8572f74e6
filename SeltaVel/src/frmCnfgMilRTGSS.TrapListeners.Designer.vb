Partial Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvwListeners As WmuxSnmpMng.ListViewSNMP
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlTrapDestination As WmuxCommonCS.PanelEx
End Class
