' The close codes of a link synchronisation error, as LinkWiz.CloseMe takes them: Failed (2) closes
' the wizard at once, without the cancel question (LinkWizd2000 closes with 2 in the same case).
Friend Enum LinkSyncError As Integer
    Failed = 2
End Enum
