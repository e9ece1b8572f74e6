using WmuxBusinessLogic;

namespace BraveRo.Interfaces
{
    /// <summary>
    /// TDM Backup interface
    /// </summary>
    public interface ITdmBackupPanel
    {
        /// <summary>
        /// Gets a value indicating whether is dirty.
        /// </summary>
        bool IsDirty { get; }
        /// <summary>
        /// Gets a value indicating whether is tdm backup mode dirty.
        /// </summary>
        bool IsTdmBackupModeDirty { get; }
        /// <summary>
        /// Validate page data - mandatory exact implementation.
        /// </summary>
        /// <returns>True - if data is valid, False otherwise.</returns>
        bool ValidatePageData();
        /// <summary>
        /// Reset flags - mandatory exact implementation.
        /// </summary>
        void ResetFlags();
        /// <summary>
        /// Init page data - mandatory exact implementation.
        /// </summary>
        /// <returns>True - if initialized successully, False otherwise.</returns>
        bool InitPageData();
        /// <summary>
        /// Gets or sets supported flag.
        /// </summary>
        bool Supported { get; set; }
        /// <summary>
        /// Gets the tdm Backupmode mode.
        /// </summary>
        CTDMBackupState.eTDMBackupModes TDMBackupMode { get; }
        /// <summary>
        /// Gets multi mode flag.
        /// </summary>
        bool IsMulti { get; }
        /// <summary>
        /// Gets the local tdm Backup Link value.
        /// </summary>
        CTDMBackupState.eTDMBackupLinks TDMBackupLinkLocal { get; }
        /// <summary>
        /// Gets the remote tdm Backup Link value.
        /// </summary>
        CTDMBackupState.eTDMBackupLinks TDMBackupLinkRemote { get; }
        /// <summary>
        /// Gets a value indicating whether is tdm Backup Link dirty.
        /// </summary>
        bool IsTdmBackupLinkDirty { get; }
    }
}
