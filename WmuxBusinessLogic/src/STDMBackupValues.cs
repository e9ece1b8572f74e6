/*
 * Groups a TDM backup mode, the state of the active links and the backup link as one value.
 */
namespace WmuxBusinessLogic
{
    public struct STDMBackupValues
    {
        public CTDMBackupState.eTDMBackupModes Mode;
        public CTDMBackupState.eTDMBackupCurrentActiveLinks ActiveLinksState;
        public CTDMBackupState.eTDMBackupLinks BackupLink;
    }

}
