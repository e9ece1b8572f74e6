/*
 * Runs the ZalmeRio FTPS server and its FTPS, FTP, SFTP and SCP clients end to end over loopback.
 * Each test builds its fixtures from disposable helpers: RunningFtpsServer starts the server and
 * asserts that it started, TrustedCertificate places a certificate from the resources in the
 * current user's root store, and LocalSshServer creates a system user and runs sshd with a private
 * configuration. xUnit creates a new instance for each test, so every test gets its own _dir,
 * which TempFile fills and Dispose removes. Server-side files go into the home directories from
 * DefaultSettings.Settings.Users and are deleted by the test that wrote them.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using Xunit;
using ZalmeRio;
using ZalmeRio.Ftps;
using ZalmeRio.Properties;
using ZalmeRio.ZalmeRio;

namespace UnitTests
{
    /// <summary>
    /// 003 ZalmeRio on 127.0.0.1: the FTPS server with the FTPS client, the FTP client (against the
    /// same server, without TLS), and the SFTP and SCP clients against an OpenSSH server that the
    /// test starts. The code fixes the ports (FTP 21, SSH 22), so the tests run as root, one after
    /// the other (one class).
    /// </summary>
    public class ZalmeRioTests : IDisposable
    {
        private const string Loopback = "127.0.0.1";
        /// <summary>
        /// The "N" format gives 32 hex digits without dashes, so no two instances share a
        /// directory.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "ZalmeRio_" + Guid.NewGuid().ToString("N"));

        public ZalmeRioTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            // The recursive delete also removes the downloaded copies (".a", ".b", ".back"),
            // because they are written beside the TempFile paths inside _dir.
            Directory.Delete(_dir, true);
        }

        [Fact]
        public void FtpsServerServesTwoDevicesSessionsAndRefusesAWrongPasswordAndAnUnknownUser()
        {
            // A fresh random password for each test; the server is started with it for both
            // accounts.
            string password = Guid.NewGuid().ToString("N");
            // The using blocks dispose in reverse order: the certificate leaves the store before
            // the server stops.
            using (var server = new RunningFtpsServer(password))
            using (new TrustedCertificate(Resources.FtpsSrv, "CERTIFICATE_PASSWORD"))
            {
                // One pass for each configured user. The three files are deleted at the end of
                // each pass, so a home directory shared by two users holds none of these names
                // when the next pass starts.
                foreach (UserInfo user in DefaultSettings.Settings.Users)
                {
                    File.WriteAllBytes(Path.Combine(user.HomeDirectory, "a.bin"), new byte[] { 1, 2 });
                    File.WriteAllBytes(Path.Combine(user.HomeDirectory, "b.bin"), new byte[] { 3 });
                    // Five bytes; the downloads land at this path plus ".a" and ".b".
                    string local = TempFile(new byte[] { 1, 2, 3, 4, 5 });
                    var watch = Stopwatch.StartNew();
                    using (var client = new FtpsUploadHelper())
                    {
                        // Connect reports failure by returning false, which the refusal checks
                        // further down depend on.
                        Assert.True(client.Connect(Loopback, user.Name, password, DefaultSettings.Settings.ListeningPort));
                        Assert.True(client.FileExists("/a.bin"));
                        // other.bin is never created, so this checks the negative answer.
                        Assert.False(client.FileExists("/other.bin"));
                        Assert.True(client.DownloadFile("/a.bin", local + ".a"));
                        Assert.True(client.DownloadFile("/b.bin", local + ".b"));
                        Assert.True(client.Upload(local, "/backup.bin"));
                    }
                    // The session's close (QUIT) is answered at once, not after the 60-s socket time-out.
                    Assert.True(watch.Elapsed < TimeSpan.FromSeconds(10), user.Name + " took " + watch.Elapsed);
                    // Only b.bin's download is compared by content; a.bin's download is checked
                    // only by its true result.
                    Assert.Equal(new byte[] { 3 }, File.ReadAllBytes(local + ".b"));
                    // The upload is checked on the server's disk, because the server and the test
                    // share the file system.
                    Assert.Equal(File.ReadAllBytes(local), File.ReadAllBytes(Path.Combine(user.HomeDirectory, "backup.bin")));
                    foreach (string name in new[] { "a.bin", "b.bin", "backup.bin" })
                        File.Delete(Path.Combine(user.HomeDirectory, name));
                }

                // First throws if the user list is empty. The wrong password is tried against this
                // user, and the unknown name "nobody" is tried with the right password.
                UserInfo swu = DefaultSettings.Settings.Users.First();
                var refusals = Stopwatch.StartNew();
                using (var client = new FtpsUploadHelper())
                    Assert.False(client.Connect(Loopback, swu.Name, password + "x", DefaultSettings.Settings.ListeningPort));
                using (var client = new FtpsUploadHelper())
                    Assert.False(client.Connect(Loopback, "nobody", password, DefaultSettings.Settings.ListeningPort));
                // Both refused connections, each with its own helper, must finish within 10
                // seconds together.
                Assert.True(refusals.Elapsed < TimeSpan.FromSeconds(10), "the refusals took " + refusals.Elapsed);
            }
        }

        /// <summary>A start that fails (port 21 taken) leaves the server stopped, so that a later start runs it.</summary>
        [Fact]
        public void FtpsServerStartsAfterAFailedStart()
        {
            string password = Guid.NewGuid().ToString("N");
            // Starts true, so the Assert.False below proves that the callback ran and reported
            // failure.
            bool started = true;
            var server = new FtpsServerWrapper();
            // Holds loopback port 21, the port the server needs; Stop in the finally block frees
            // it even if StartServer throws.
            var taken = new TcpListener(IPAddress.Parse(Loopback), 21);
            taken.Start();
            try
            {
                // The assertion after this call reads started, so the test expects the callback to
                // run before StartServer returns.
                server.StartServer((ok, msg) => started = ok, FtpLibConst.SWU_AND_BAKUP_USER, password, FtpLibConst.USER_MODE_DEFAULT, Loopback);
            }
            finally
            {
                taken.Stop();
            }
            Assert.False(started);
            try
            {
                // The same wrapper instance, now with port 21 free.
                server.StartServer((ok, msg) => started = ok, FtpLibConst.SWU_AND_BAKUP_USER, password, FtpLibConst.USER_MODE_DEFAULT, Loopback);
                Assert.True(started);
                Assert.True(server.IsRunning);
            }
            finally
            {
                // Stops the server even when an assertion fails, so later tests can bind port 21.
                server.StopServer();
            }
        }

        [Fact]
        public void FtpClientMovesAFileToAndFromTheServer()
        {
            string password = Guid.NewGuid().ToString("N");
            using (new RunningFtpsServer(password))
            {
                // Single picks the one user whose home is the backup folder; it throws if none or
                // several match.
                UserInfo user = DefaultSettings.Settings.Users.Single(u => u.HomeDirectory == DefaultSettings.Settings.BackupFolderPath);
                string local = TempFile(new byte[] { 9, 8, 7 });
                string back = local + ".back";
                using (var ftp = new FtpClientExt(Loopback, user.Name, password))
                {
                    // The port is set before the first transfer.
                    ftp.Port = DefaultSettings.Settings.ListeningPort;
                    ftp.Upload(local, "/config.bak");
                    ftp.Download("/config.bak", back);
                    ftp.Disconnect();
                }
                string stored = Path.Combine(user.HomeDirectory, "config.bak");
                Assert.Equal(new byte[] { 9, 8, 7 }, File.ReadAllBytes(stored));
                Assert.Equal(new byte[] { 9, 8, 7 }, File.ReadAllBytes(back));
                File.Delete(stored);
            }
        }

        [Fact]
        public void SftpClientMovesAFileToAndFromTheServer()
        {
            // The client is disposed before sshd is killed and its user removed.
            using (var ssh = new LocalSshServer())
            using (var sftp = new SftpClientExt(Loopback, ssh.User, ssh.Password))
            {
                string local = TempFile(new byte[] { 4, 2 });
                // Home is a local path with "/" separators, since sshd runs on this machine.
                string remote = ssh.Home + "/sftp.bin";
                sftp.Upload(local, remote);
                Assert.True(sftp.FileExists(remote));
                sftp.Download(remote, local + ".back");
                Assert.Equal(new byte[] { 4, 2 }, File.ReadAllBytes(local + ".back"));
            }
        }

        [Fact]
        public void ScpClientMovesAFileToAndFromTheServer()
        {
            using (var ssh = new LocalSshServer())
            using (var scp = new ScpClientExt(Loopback, ssh.User, ssh.Password))
            {
                string local = TempFile(new byte[] { 6, 6, 6 });
                string remote = ssh.Home + "/scp.bin";
                scp.Upload(local, remote);
                // The uploaded file is read straight from disk, as the SSH server is local.
                Assert.Equal(new byte[] { 6, 6, 6 }, File.ReadAllBytes(remote));
                scp.Download(remote, local + ".back");
                Assert.Equal(new byte[] { 6, 6, 6 }, File.ReadAllBytes(local + ".back"));
            }
        }

        /// <summary>
        /// Returns a new file in _dir, named by a GUID and holding the given bytes.
        /// </summary>
        private string TempFile(byte[] content)
        {
            string path = Path.Combine(_dir, Guid.NewGuid().ToString("N"));
            File.WriteAllBytes(path, content);
            return path;
        }

        /// <summary>The FTPS server as the callers start it: the SWU and backup accounts with one password.</summary>
        private sealed class RunningFtpsServer : IDisposable
        {
            private readonly FtpsServerWrapper _server = new FtpsServerWrapper();

            public RunningFtpsServer(string password)
            {
                bool started = false;
                // If the callback never runs, the failure message shows "no callback" instead of
                // an empty string.
                string error = "no callback";
                _server.StartServer((ok, msg) => { started = ok; error = msg; }, FtpLibConst.SWU_AND_BAKUP_USER, password, FtpLibConst.USER_MODE_DEFAULT, Loopback);
                Assert.True(started, error);
                Assert.True(_server.IsRunning);
            }

            public void Dispose()
            {
                _server.StopServer();
            }
        }

        /// <summary>Puts a certificate among the user's trusted roots for the test's time.</summary>
        private sealed class TrustedCertificate : IDisposable
        {
            private readonly X509Certificate2 _cert;

            public TrustedCertificate(byte[] pfx, string password)
            {
                // The inner object is loaded from the PFX; RawData holds only the encoded
                // certificate, so the store gets the certificate without its private key.
                _cert = new X509Certificate2(new X509Certificate2(pfx, password).RawData);
                Change(store => store.Add(_cert));
            }

            public void Dispose()
            {
                Change(store => store.Remove(_cert));
            }

            private static void Change(Action<X509Store> action)
            {
                var store = new X509Store(StoreName.Root, StoreLocation.CurrentUser);
                store.Open(OpenFlags.ReadWrite);
                // The store is closed even if Add or Remove throws.
                try { action(store); }
                finally { store.Close(); }
            }
        }

        /// <summary>
        /// OpenSSH's sshd (Debian package openssh-server) on 127.0.0.1:22 with its own host key and
        /// configuration, for a user made for the test with a random password (removed again).
        /// Needs root: it adds a system user and binds port 22, the port the clients use.
        /// </summary>
        private sealed class LocalSshServer : IDisposable
        {
            private readonly string _dir = Path.Combine(Path.GetTempPath(), "ZalmeRioSsh_" + Guid.NewGuid().ToString("N"));
            private readonly Process _sshd;

            /// <summary>
            /// "zr" plus 8 hex digits: a 10-character name that starts with a letter.
            /// </summary>
            public string User { get; } = "zr" + Guid.NewGuid().ToString("N").Substring(0, 8);
            public string Password { get; } = Guid.NewGuid().ToString("N");
            public string Home { get { return _dir + "/home"; } }

            public LocalSshServer()
            {
                Assert.True(File.Exists("/usr/sbin/sshd"), "OpenSSH server missing: apt-get install openssh-server");
                // Checked first, because the wait loop below would otherwise succeed against some
                // other server already on port 22.
                Assert.False(Listening(), "port 22 of " + Loopback + " is taken");
                Directory.CreateDirectory(Home);
                Directory.CreateDirectory("/run/sshd");
                // Writes host_key and host_key.pub into _dir; the configuration names host_key.
                Run("ssh-keygen", "-q -t ed25519 -N \"\" -f " + _dir + "/host_key");
                // -M skips creating a home directory; Home was created above and is given to the
                // user by chown.
                Run("useradd", "-M -d " + Home + " -s /bin/sh " + User);
                // chpasswd reads "user:password" lines from standard input.
                Run("chpasswd", "", User + ":" + Password + "\n");
                Run("chown", User + " " + Home);
                // With password authentication and UsePAM off, sshd checks the password set by
                // chpasswd; AllowUsers admits only the test user, and internal-sftp serves the
                // SFTP client.
                File.WriteAllText(_dir + "/sshd_config", string.Join("\n",
                    "ListenAddress " + Loopback, "Port 22", "HostKey " + _dir + "/host_key", "PidFile " + _dir + "/sshd.pid",
                    "PasswordAuthentication yes", "KbdInteractiveAuthentication no", "UsePAM no", "PermitRootLogin no",
                    "AllowUsers " + User, "Subsystem sftp internal-sftp", ""));
                // -D keeps sshd in the foreground so that _sshd is the daemon itself and Kill
                // stops it; -e sends its log to stderr.
                _sshd = Process.Start(new ProcessStartInfo("/usr/sbin/sshd", "-D -e -f " + _dir + "/sshd_config")
                {
                    UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true
                });
                // Both redirected streams are read asynchronously so that sshd's output is
                // consumed while it runs.
                _sshd.BeginErrorReadLine();
                _sshd.BeginOutputReadLine();
                // At most 100 tries 100 ms apart, about 10 seconds, failing early if sshd exits.
                for (int i = 0; !Listening(); i++)
                {
                    Assert.False(_sshd.HasExited, "sshd stopped: is port 22 taken?");
                    Assert.True(i < 100, "sshd does not listen on " + Loopback + ":22");
                    Thread.Sleep(100);
                }
            }

            public void Dispose()
            {
                // Kill is followed by a wait of up to 5 seconds before the user is removed.
                if (_sshd != null && !_sshd.HasExited)
                {
                    _sshd.Kill();
                    _sshd.WaitForExit(5000);
                }
                Run("userdel", User);
                // Removes the host key, the configuration, the pid file and the user's home.
                Directory.Delete(_dir, true);
            }

            /// <summary>
            /// Port 22 counts as listening when a TCP connect succeeds; a SocketException such as a
            /// refusal means it is not.
            /// </summary>
            private static bool Listening()
            {
                using (var probe = new TcpClient())
                {
                    try { probe.Connect(Loopback, 22); return true; }
                    catch (SocketException) { return false; }
                }
            }

            private static void Run(string file, string arguments, string input = null)
            {
                // Standard input is redirected only when there is input to send.
                var info = new ProcessStartInfo(file, arguments) { UseShellExecute = false, RedirectStandardInput = input != null };
                using (Process p = Process.Start(info))
                {
                    if (input != null)
                    {
                        p.StandardInput.Write(input);
                        // Closing standard input marks the end of the data; without it the tool
                        // could wait for more and WaitForExit would not return.
                        p.StandardInput.Close();
                    }
                    p.WaitForExit();
                    // A nonzero exit code fails the test with the command and its code.
                    Assert.True(p.ExitCode == 0, file + " " + arguments + " failed: " + p.ExitCode);
                }
            }
        }
    }
}
