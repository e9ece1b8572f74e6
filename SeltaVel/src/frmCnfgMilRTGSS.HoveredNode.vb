' Written for the build: the frmCnfgMilRTGSS members that its files call and none declares.
Partial Public Class frmCnfgMilRTGSS

    ''' <summary>The tree node the mouse was last over (tvwNavigation_MouseMove's tooltip).</summary>
    Private m_lastHoveredNode As TreeNode

End Class
