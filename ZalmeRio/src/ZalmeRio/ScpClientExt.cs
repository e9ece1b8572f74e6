/*
 * Gives the SSH.NET SCP client Download, Upload, DownloadDirectory and UploadDirectory calls that
 * take path strings, matching the FTP client's method names. Each call maps onto the base class's
 * stream or DirectoryInfo overloads. The constructor sets a 60-second timeout and a single
 * session, then connects at once, so a new instance is ready to transfer or the constructor
 * throws.
 */
using System;
using System.IO;
using FluentFTP; // was System.Net.FtpClient, unused here
using Renci.SshNet;

namespace ZalmeRio.ZalmeRio
{
    public class ScpClientExt : ScpClient
    {
        public ScpClientExt(string host, string userName, string password) : base(host, userName, password)
        {
            ConnectionInfo.Timeout = TimeSpan.FromSeconds(60);
            ConnectionInfo.MaxSessions = 1;
            Connect();
        }

        public void Download(string sourcePathName, string destinationPathName)
        {
            // The local file is created or truncated before the transfer starts, and the using
            // block closes it.
            using (Stream source = File.Create(destinationPathName))
            {
                Download(sourcePathName, source);
            }
        }

        public void DownloadDirectory(string sourcePathName, string destinationPathName)
        {
            // Delegates to the base overload that takes a local DirectoryInfo.
            Download(sourcePathName, new DirectoryInfo(destinationPathName));
        }

        public void Upload(string sourcePathName, string destinationPathName)
        {
            // The local file has to exist already. The stream is closed after the upload returns.
            var fs = new FileStream(sourcePathName, FileMode.Open);
            Upload(fs, destinationPathName);
            fs.Close();
        }

        public void UploadDirectory(string sourcePathName, string destinationPathName)
        {
            // Delegates to the base overload that takes a local DirectoryInfo as the source.
            Upload(new DirectoryInfo(sourcePathName), destinationPathName);
        }

        public bool DirectoryExists(string path)
        {
            return false;
        }

        public bool FileExists(string path)
        {
            return false;
        }

        public void Rename(string path, string dest)
        {

        }
    }
}
