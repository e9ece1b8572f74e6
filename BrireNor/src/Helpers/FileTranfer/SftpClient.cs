using System;
using System.IO;
using Renci.SshNet;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;
using ZalmeRio.ZalmeRio;
using BrireNor.Helpers.FileTranfer;

namespace BrireNor.Helpers.FileTranfer
{
	/// <summary>
	/// Wraps the SftpClient class for managing SFTP file transfers.
	/// </summary>
	public class SftpClient : IFileTranferClient, IDisposable
	{

		/// <summary>The base sftp client.</summary>
		private readonly SftpClientExt _client;

		/// <summary>Gets or sets the host.</summary>
		/// <value>The host.</value>
		public string Host { get; set; }

		/// <summary>Initializes a new instance of the <see cref="SftpClient"/> class.</summary>
		/// <param name="host">The host.</param>
		/// <param name="userName">Name of the user.</param>
		/// <param name="password">The password.</param>
		public SftpClient(string host, string userName, string password)
		{
			// Kept only to report which device this client points at; it plays no part in the
			// connection itself.
			this.Host = host;

			// The constructor only builds the client and does not connect, so any connection
			// failure shows up on the first transfer call rather than here.
			_client = new SftpClientExt(host, userName, password);
		}

		/// <summary>Downloads the specified source path name and saves it to the destination path name.</summary>
		/// <param name="sourcePathName">Name of the source path.</param>
		/// <param name="destinationPathName">Name of the destination path.</param>
		public void Download(string sourcePathName, string destinationPathName)
		{
			// Each transfer and query method passes its paths through unchanged to the wrapped
			// client, so path format rules and any exceptions come from that client.
			_client.Download(sourcePathName, destinationPathName);
		}

		/// <summary>
		/// Copies a whole remote folder to a local folder, with the same pass-through behaviour as
		/// single-file download.
		/// </summary>
		public void DownloadDirectory(string sourcePathName, string destinationPathName)
		{
			_client.DownloadDirectory(sourcePathName, destinationPathName);
		}

		/// <summary>Determines whether a source file exists on a sftp site.</summary>
		/// <param name="sourceFileName">Name of the source file.</param>
		/// <returns>
		/// <c>true</c> if file exists; otherwise, <c>false</c>.
		/// </returns>
		public bool FileExists(string sourceFileName)
		{
			// Existence checks let callers choose between upload, rename or delete without first
			// catching a failure from the remote side.
			return _client.FileExists(sourceFileName);
		}

		/// <summary>Creates a directory on the sftp site.</summary>
		/// <param name="folder">The folder.</param>
		public void CreateDirectory(string folder)
		{
			_client.CreateDirectory(folder);
		}

		/// <summary>Deletes the specified file.</summary>
		/// <param name="filePath">The file path.</param>
		public void DeleteFile(string filePath)
		{
			_client.DeleteFile(filePath);
		}

		/// <summary>Determines whether the specified directory exists.</summary>
		/// <param name="dir">The dir.</param>
		/// <returns>
		/// <c>true</c> if directory exists; otherwise, <c>false</c>.
		/// </returns>
		public bool DirectoryExists(string dir)
		{
			return _client.DirectoryExists(dir);
		}

		/// <summary>Renames the specified path.</summary>
		/// <param name="path">The path.</param>
		/// <param name="dest">The dest.</param>
		public void Rename(string path, string dest)
		{
			// Renaming on the device side lets a caller upload under one name and switch it to its
			// final name in a single remote step.
			_client.Rename(path, dest);
		}

		/// <summary>Uploads the specified source path name to the destination path name.</summary>
		/// <param name="sourcePathName">Name of the source path.</param>
		/// <param name="destinationPathName">Name of the destination path.</param>
		public void Upload(string sourcePathName, string destinationPathName)
		{
			_client.Upload(sourcePathName, destinationPathName);
		}

		/// <summary>Uploads the directory.</summary>
		/// <param name="sourcePathName">Name of the source path.</param>
		/// <param name="destinationPathName">Name of the destination path.</param>
		public void UploadDirectory(string sourcePathName, string destinationPathName)
		{
			// Uploads a whole local folder to the remote destination, with the same pass-through
			// behaviour as single-file upload.
			_client.UploadDirectory(sourcePathName, destinationPathName);
		}

		/// <summary>Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.</summary>
		public void Dispose()
		{
			_client.Disconnect();
			_client.Dispose();
		}
	}
}
