' The rank of a node in a TDM backup chain, as the monitor's TDMBackupState(index) takes it; the
' local node is rank 1 (CPagePanelTDMBackupMulti reads TDMBackupState(1) for the local site).
Friend Enum eNodeRank As Integer
    RANK_LOCAL = 1
End Enum
