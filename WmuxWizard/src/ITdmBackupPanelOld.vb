' Declares the contract for the older TDM backup page: dirty flags, validation, flag reset and
' initialisation, and read access to the chosen backup mode, the multi flag and the backup link
' for each site.
Imports WmuxBusinessLogic.CTDMBackupState

Public Interface ITdmBackupPanelOld

#Region "Properities"

    ReadOnly Property IsDirty() As Boolean
    ReadOnly Property IsTdmBackupModeDirty() As Boolean
    ReadOnly Property IsTdmBackupLinkDirty() As Boolean
    Function ValidatePageData() As Boolean
    Sub ResetFlags()
    Function InitPageData() As Boolean

    Property Supported() As Boolean
    ReadOnly Property TDMBackupMode() As eTDMBackupModes
    ReadOnly Property IsMulti() As Boolean
    ReadOnly Property TDMBackupLinkLocal() As eTDMBackupLinks
    ReadOnly Property TDMBackupLinkRemote() As eTDMBackupLinks
#End Region

End Interface
