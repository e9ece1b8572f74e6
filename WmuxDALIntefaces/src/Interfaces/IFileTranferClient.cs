/*
 * Disposable remote file transfer client bound to a settable Host. It downloads and uploads single
 * files or whole directories, checks whether files and directories exist, and creates directories,
 * deletes files and renames them.
 */
using System;

namespace WmuxDALIntefaces.Interfaces
{
    public interface IFileTranferClient : IDisposable
    {
        void Download(string sourcePathName, string destinationPathName);
        /// <summary>
        /// As in Download and Upload, the source comes first and the destination second.
        /// swuOduRootFolder is therefore the source here and the destination in UploadDirectory.
        /// </summary>
        void DownloadDirectory(string swuOduRootFolder, string fileSystemRootFolder);
        bool FileExists(string sourceFileName);
        /// <summary>
        /// Host is a property rather than a per-call argument, so every call on one client uses
        /// whichever host is set at that moment.
        /// </summary>
        string Host { get; set; }
        void CreateDirectory(string swuOduRootFolder);
        void DeleteFile(string destinationPathName);
        bool DirectoryExists(string flashdiskHighlinkBin);
        void Rename(string destinationPathName, string s);
        void Upload(string fileNameFool, string destinationPathName);
        void UploadDirectory(string path, string swuOduRootFolder);
    }
}
