/*
 * Wraps the SSH.NET SFTP client with path-based file and folder transfers that match the FTP
 * client's method names. The constructor sets a 60-second timeout and one session, then connects
 * immediately. Folder download walks remote listings and recurses into subfolders, skipping
 * symbolic links and unsafe names. Folder upload walks local folders and creates missing remote
 * folders before recursing. DirectoryExists and FileExists both call the same Exists, so neither
 * tells a file from a folder.
 */
using System;
using System.IO;
using FluentFTP; // was System.Net.FtpClient, unused here
using Renci.SshNet;
using Renci.SshNet.Common;
using Renci.SshNet.Sftp;

namespace ZalmeRio.ZalmeRio
{
    public class SftpClientExt : SftpClient
    {
        public SftpClientExt(string host, string userName, string password) : base(host, userName, password)
        {
            ConnectionInfo.Timeout = TimeSpan.FromSeconds(60);
            ConnectionInfo.MaxSessions = 1;
            Connect();
        }

        public void Download(string sourcePathName, string destinationPathName)
        {
            using (Stream source = File.Create(destinationPathName))
            {
                DownloadFile(sourcePathName, source);
            }
        }

        public void DownloadDirectory(string sourcePathName, string destinationPathName)
        {
            // Symbolic links are neither copied nor followed. Files go to destinationPathName
            // joined with a backslash. Subfolders are created locally with Path.Combine and then
            // recursed into.
            var files = ListDirectory(sourcePathName);
            foreach (var file in files)
            {
                // Rejects empty names, '.', '..' and names with characters invalid in a local file
                // name before they reach any local path.
                if (!IsPlainFileName(file.Name))
                    continue;
                if (!file.IsDirectory && !file.IsSymbolicLink)
                    Download(file.FullName, destinationPathName + "\\" + file.Name);
                else if (!file.IsSymbolicLink && file.Name != "." && file.Name != "..")
                {
                    var directory = Directory.CreateDirectory(Path.Combine(destinationPathName, file.Name));
                    DownloadDirectory(file.FullName, directory.FullName);
                }
            }
        }

        private static bool IsPlainFileName(string name)
        {
            return !string.IsNullOrEmpty(name) && name != "." && name != ".."
                   && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
        }

        public void Upload(string sourcePathName, string destinationPathName)
        {
            // The local file has to exist already. The stream is closed after UploadFile returns.
            var fs = new FileStream(sourcePathName, FileMode.Open);
            UploadFile(fs, destinationPathName);
            fs.Close();
        }

        public void UploadDirectory(string sourcePathName, string destinationPathName)
        {
            string[] files = Directory.GetFiles(sourcePathName, "*.*");
            string[] directories = Directory.GetDirectories(sourcePathName);

            foreach (string file in files)
                Upload(file, destinationPathName + "/" + Path.GetFileName(file));
            foreach (string directory in directories)
            {
                // Checks first so that an existing remote folder is reused rather than created
                // again. For example, uploading C:\a to /r checks /r/b for C:\a\b.
                if (!DirectoryExists(destinationPathName + "/" + Path.GetFileName(directory)))
                    CreateDirectory(destinationPathName + "/" + Path.GetFileName(directory));
                UploadDirectory(directory, destinationPathName + "/" + Path.GetFileName(directory));
            }
        }

        public bool DirectoryExists(string path)
        {
            // Exists reports any entry at the path, whether file or folder.
            return Exists(path);
        }

        public bool FileExists(string path)
        {
            return Exists(path);
        }

        public void Rename(string path, string dest)
        {
            RenameFile(path, dest);
        }
    }
}
