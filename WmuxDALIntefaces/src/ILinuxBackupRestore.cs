/*
 * Declares backup, restore validation, restore, restore metadata and cancel operations. Each takes
 * an Action<bool, string> callback that receives a success flag and a message.
 * BackupRestoreProccessFinished and RestoreValidationFinished have the same bool-and-string shape,
 * so completion results can be passed in. The contract also exposes the manager IP, a settable
 * remote path, a settable cancel flag, a query-queue insert and a cleanup call.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ILinuxBackupRestore : IRestorable
    {
        string ManagerIp { get; }
        string RemoteFilePath { get; set; }
        void BackupData(string filePath, Action<bool, string> callbackAction);
        void BackupRestoreProccessFinished(bool succeed, string errMsg);
        void ValidateRestoreData(string filePath, Action<bool, string> callbackAction);
        void RestoreValidationFinished(bool succeed, string errMsgOrMetadata);
        /// <summary>
        /// Unlike the other operations, the callback comes first here, followed by the path and a
        /// defaultIp flag.
        /// </summary>
        void RestoreData(Action<bool, string> callbackAction, string filePath, bool defaultIp);
        void InsertQueryToQueue(GlobalConsts.eQueryStages query);
        void CleanBackupRestoreResources();
        void UpdateSwuError(string description = null);
        bool DeviceSwuWithoutIpSupported { get; }
        void GetRestoreMetadata(Action<bool,string> callbackAction);
        void CancelRestore(Action<bool,string> callbackAction);
        bool IsCancel { get; set;}
    }
}
