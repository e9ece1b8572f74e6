/*
 * Extends the FluentFTP client with whole-file and whole-tree transfers between local disk and an
 * FTP server, plus optional trace logging to a file. Download and Upload copy data through a 32 KB
 * buffer between a FluentFTP data stream and a buffered local file stream from OpenFileStream,
 * then read the server's final transfer reply. UploadDirectory and DownloadDirectory walk local
 * folders or remote listings recursively and call the single-file methods for each file.
 * AddFileForLog attaches a trace listener, and Disconnect detaches it before closing the
 * connection.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using FluentFTP;
using System.Security.Cryptography.X509Certificates;

namespace ZalmeRio
{
    public class FtpClientExt : FtpClient
    {
        /// <summary>
        /// Size in bytes of both the copy buffer in Download and Upload and the BufferedStream that
        /// OpenFileStream wraps around local files.
        /// </summary>
        private const int FileBufferSize = 32768;

        /// <summary>
        /// Set by AddFileForLog; Disconnect removes it from FtpTrace only when it is non-null.
        /// </summary>
        private TextWriterTraceListener _traceListener;

        private X509CertificateCollection ClientCertificates { get; set; }

        public FtpClientExt(string host, string userName, string password)
        {
            Host = host;
            Credentials = new NetworkCredential(userName, password);
            ClientCertificates = new X509CertificateCollection();
            EnableThreadSafeDataConnections = false;
        }

        public FtpClientExt()
        {
            // This form leaves Host and Credentials for the caller to set before connecting.
            ClientCertificates = new X509CertificateCollection();
        }

        /// <summary>
        /// Download the file locally
        /// </summary>
        /// <param name="sourcePathName">The remote file name to download</param>
        /// <param name="destinationPathName">Local file name which will store the content of the downloaded file</param>
        public void Download(string sourcePathName, string destinationPathName)
        {
            using (Stream source = OpenRead(sourcePathName, FtpDataType.Binary))
            {
                var buffer = new byte[FileBufferSize];
                using (Stream destination = OpenFileStream(destinationPathName, false))
                {
                    int read;
                    // Copies until Read returns 0, which marks the end of the remote data. Each
                    // chunk is flushed to the local file right after it is written.
                    do
                    {
                        read = source.Read(buffer, 0, buffer.Length);
                        if (read == 0)
                            break;
                        destination.Write(buffer, 0, read);
                        destination.Flush();
                    } while (true);
                }
                source.Close();
            }
            GetReply(); // FluentFTP leaves the transfer's final reply to the caller
        }

        public void Upload(string sourcePathName, string destinationPathName)
        {
            using (Stream destination = OpenWrite(destinationPathName))
            {
                using (Stream source = OpenFileStream(sourcePathName, true))
                {
                    var buffer = new byte[FileBufferSize];
                    var read = 0;
                    // The loop ends when the local file is exhausted. Each chunk is flushed to the
                    // server stream as soon as it is written.
                    while ((read = source.Read(buffer, 0, buffer.Length)) > 0)
                    {
                        if (read == 0)
                            break;
                        destination.Write(buffer, 0, read);
                        destination.Flush();
                    }
                    source.Close();
                }
            }
            GetReply(); // FluentFTP leaves the transfer's final reply to the caller
        }

        public void UploadDirectory(string sourcePathName, string destinationPathName)
        {
            // Files are uploaded before subfolders, and each subfolder is created on the server
            // before it is filled. Remote paths are joined with '/'. The destination root itself
            // is not created here. For example, UploadDirectory(C:\a, /r) sends C:\a\x.txt to
            // /r/x.txt, creates /r/b, and sends C:\a\b\y.txt to /r/b/y.txt.
            string[] files = Directory.GetFiles(sourcePathName, "*.*");
            string[] directories = Directory.GetDirectories(sourcePathName);

            foreach (string file in files)
                Upload(file, destinationPathName + "/" + Path.GetFileName(file));
            foreach (string directory in directories)
            {
                CreateDirectory(destinationPathName + "/" + Path.GetFileName(directory));
                UploadDirectory(directory, destinationPathName + "/" + Path.GetFileName(directory));
            }
        }

        public void DownloadDirectory(string sourcePathName, string destinationPathName)
        {
            foreach (var ftpItem in GetListing(sourcePathName))
            {
                // Skips empty names, '.', '..' and any name containing characters that are invalid
                // in a local file name, so such entries are never joined onto the local path.
                if (!IsPlainFileName(ftpItem.Name))
                    continue;
                if (ftpItem.Type == FtpFileSystemObjectType.Directory)
                {
                    // Local paths are joined with a backslash. The local folder is created before
                    // recursing so that nested downloads have a target.
                    Directory.CreateDirectory(destinationPathName + "\\" + ftpItem.Name);
                    DownloadDirectory(ftpItem.FullName, destinationPathName + "\\" + ftpItem.Name);
                }
                else
                {
                    Download(ftpItem.FullName, destinationPathName + "\\" + ftpItem.Name);
                }
            }
        }

        private static bool IsPlainFileName(string name)
        {
            return !string.IsNullOrEmpty(name) && name != "." && name != ".."
                   && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
        }

        public void AddFileForLog(string fileName)
        {
            // Each call replaces the stored listener, but earlier listeners stay attached to
            // FtpTrace. Only the latest one is removed on Disconnect.
            _traceListener = new TextWriterTraceListener(fileName);
            FtpTrace.AddListener(_traceListener);
        }

        public override void Disconnect()
        {
            if (_traceListener != null)
                FtpTrace.RemoveListener(_traceListener);
            base.Disconnect();
        }

        /// <summary>
        /// With readOnly, opens an existing file for reading; otherwise creates or truncates the
        /// file for writing. Either way the stream is wrapped in a BufferedStream of FileBufferSize
        /// bytes.
        /// </summary>
        private Stream OpenFileStream(string fileName, bool readOnly)
        {
            Stream fileStream;
            try
            {
                if (readOnly)
                {
                    return new BufferedStream(File.OpenRead(fileName), FileBufferSize);
                }
                else
                {
                    fileStream = new BufferedStream(File.Create(fileName), FileBufferSize);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return fileStream;
        }
    }
}
