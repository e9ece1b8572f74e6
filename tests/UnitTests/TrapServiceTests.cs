/*
 * Runs the trap service as a separate mono-service process on loopback ports picked at random,
 * then checks what it passes on to a destination port. A Dart.Snmp manager listens on that
 * destination port and puts every message it receives into a blocking queue. Each test sends traps
 * to the trap port and then takes forwarded messages from the queue in arrival order. The fixture
 * is shared through IClassFixture, so both tests use the same process and the same queue.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Dart.Snmp;
using MultiServiceStarter;
using SnmpUnit;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The trap service (020) started as the README starts it, under mono-service with its ports
    /// (trap, destination, Thrift) on 127.0.0.1; a Dart manager on the destination port collects what
    /// it forwards.
    /// </summary>
    public class TrapServiceFixture : IDisposable
    {
        /// <summary>
        /// Each port is found by binding port 0 on loopback. Thrift needs a TCP stream socket, and
        /// the two trap ports need UDP datagram sockets.
        /// </summary>
        public readonly int TrapPort = FreePort(SocketType.Dgram, ProtocolType.Udp);
        public readonly int DestinationPort = FreePort(SocketType.Dgram, ProtocolType.Udp);
        public readonly int ThriftPort = FreePort(SocketType.Stream, ProtocolType.Tcp);
        /// <summary>
        /// The manager callback adds to this queue on the manager's own thread, and NextForwarded
        /// takes from it on the test thread.
        /// </summary>
        public readonly BlockingCollection<MessageBase> Forwarded = new BlockingCollection<MessageBase>();
        private readonly Manager _destination = new Manager();
        /// <summary>
        /// The GUID in the name keeps this lock file apart from any other run on the same machine.
        /// </summary>
        private readonly string _lockFile = Path.Combine(Path.GetTempPath(), "nmstrap-" + Guid.NewGuid().ToString("N") + ".lock");
        private readonly Process _service;

        public TrapServiceFixture()
        {
            // The destination manager starts before the service, so nothing the service forwards
            // early is lost.
            _destination.Start((manager, message, state) => Forwarded.Add(message), new Dart.Snmp.IPEndPoint(IPAddress.Loopback, DestinationPort));
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NMSTrapService.exe");
            _service = Process.Start(new ProcessStartInfo("mono-service",
                string.Format("--debug -l:{0} {1} {2} {3} {4}", _lockFile, exe, TrapPort, DestinationPort, ThriftPort)) { UseShellExecute = false });
            // The Thrift server starts last in OnStart: once it accepts, the service is up.
            for (int i = 0; i < 100; i++)
            {
                // A TCP connection that succeeds ends the wait. After 100 refused tries, 200 ms
                // apart (about 20 seconds), the constructor returns anyway.
                try { using (new TcpClient("127.0.0.1", ThriftPort)) return; }
                catch (SocketException) { Thread.Sleep(200); }
            }
        }

        /// <summary>
        /// Waits up to 10 seconds for the next forwarded message and fails the test with a message
        /// if none arrives.
        /// </summary>
        public MessageBase NextForwarded()
        {
            MessageBase message;
            Assert.True(Forwarded.TryTake(out message, 10000), "nothing forwarded to the destination port");
            return message;
        }

        /// <summary>
        /// Disposing the socket releases the port, so the number it returns can then be passed to
        /// the service to bind.
        /// </summary>
        private static int FreePort(SocketType type, ProtocolType protocol)
        {
            using (var socket = new Socket(AddressFamily.InterNetwork, type, protocol))
            {
                socket.Bind(new System.Net.IPEndPoint(IPAddress.Loopback, 0));
                return ((System.Net.IPEndPoint)socket.LocalEndPoint).Port;
            }
        }

        public void Dispose()
        {
            // WaitForExit makes sure the process has really ended before the manager closes and
            // the lock file is deleted.
            _service.Kill();
            _service.WaitForExit();
            _destination.Close();
            File.Delete(_lockFile);
        }
    }

    /// <summary>020 NMSTrapService forwarding traps and serving 007's client.</summary>
    public class TrapServiceTests : IClassFixture<TrapServiceFixture>
    {
        private readonly TrapServiceFixture _service;

        public TrapServiceTests(TrapServiceFixture service)
        {
            _service = service;
        }

        [Fact]
        public void TrapOfTheUnitIsForwardedAndAnUndecodableOneIsRebuilt()
        {
            string mib = Path.Combine(FindRoot(), "WmuxSnmpMng", "Files", "Mib.txt");
            using (var unit = new UnitAgent(new UnitOptions { MibFile = mib }))
            {
                unit.Start();
                // The unit agent is disposed before waiting, so the trap has already been sent
                // when NextForwarded starts waiting.
                unit.SendTrap("trunkStateChanged", "127.0.0.1:" + _service.TrapPort, "v1", 2, "link lost");
            }
            var trap = Assert.IsType<TrapMessage>(_service.NextForwarded());
            Assert.Equal("1.3.6.1.4.1.4458.1000", trap.Enterprise);
            Assert.Contains(trap.Variables, v => v.Value.ToString() == "link lost");

            // No SNMP message, with enterprise 4458 in bytes 30-31 (CheckAndSendMyTrap); one of
            // another enterprise is dropped.
            var garbage = new byte[40];
            // A first byte of 0xFF keeps the datagram from parsing as a BER sequence, so the
            // service cannot decode it.
            garbage[0] = 0xFF;
            using (var udp = new UdpClient())
            {
                // This first datagram is sent ahead of the valid one. If it were forwarded, it
                // would reach the queue first and the type and enterprise checks below would fail.
                garbage[30] = 0x00; garbage[31] = 0x01;
                udp.Send(garbage, garbage.Length, "127.0.0.1", _service.TrapPort);
                garbage[30] = 0x11; garbage[31] = 0x6A;
                udp.Send(garbage, garbage.Length, "127.0.0.1", _service.TrapPort);
            }
            var rebuilt = Assert.IsType<TrapMessage>(_service.NextForwarded());
            Assert.Equal("1.3.6.1.4.1.4458.1000", rebuilt.Enterprise);
            Assert.Equal("127.0.0.1", rebuilt.AgentAddress);
            Assert.Equal(new[] { "1.3.6.1.4.1.4458.1000.100.1", "1.3.6.1.2.1.55.1.8.1.1.1", "1.3.6.1.6.3.18.1.3.0", "1.3.6.1.6.3.18.1.4.0" },
                rebuilt.Variables.Select(v => v.Id));
            // In the rebuilt trap, the third and fourth variables hold the sender's address and
            // the community string.
            Assert.Equal("127.0.0.1", rebuilt.Variables[2].Value.ToString());
            Assert.Equal("public", rebuilt.Variables[3].Value.ToString());
        }

        [Fact]
        public void ClientOf007AddsTheUserAndReadsTheVersionOnThePortTheServiceWasGiven()
        {
            var start = new ServiceStartParams
            {
                Path = "NMSTrapService.exe", ServiceName = "nmstrap", ServiceDisplayName = "NMS Trap", ServiceProcessName = "NMSTrapService",
                UdpPort = _service.TrapPort, IsManualStartType = true,
                Parameters = new[] { _service.TrapPort.ToString(), _service.DestinationPort.ToString(), _service.ThriftPort.ToString() }
            };
            // No Windows service manager here (advapi32): the start fails, the client takes the port.
            Assert.False(ServiceStarter.RunNmsTrapService(start));

            string message, error;
            // The version is read from the Thrift port that the failed start left in the client.
            Assert.Equal(5, ServiceStarter.WinSnmpHelper.GetTrapServiceVersion(out error));
            Assert.True(ServiceStarter.WinSnmpHelper.UpdateTrapService("trapuser", "trapsecret", "sha1", "aes128", out message));
            Assert.Equal("WinSnmpHelper: user trapuser added to trap service", message);
            // Sending the same user a second time changes the message from added to updated, so a
            // repeated user is accepted and not rejected.
            Assert.True(ServiceStarter.WinSnmpHelper.UpdateTrapService("trapuser", "trapsecret", "sha1", "aes128", out message));
            Assert.Equal("WinSnmpHelper: user trapuser parameters updated in trap service", message);

            // The user now decodes v3 traps, which go on as v2c with community "public".
            using (var agent = new Agent())
            {
                // Port 0 lets the agent bind any local port, since it only sends.
                agent.Start(null, new Dart.Snmp.IPEndPoint(IPAddress.Loopback, 0), false);
                var v3 = new NotificationMessage { Version = SnmpVersion.Three };
                // The privacy password reuses the single secret given to UpdateTrapService, which
                // took no separate privacy key.
                v3.Security = new Security { Username = "trapuser", AuthenticationPassword = "trapsecret", AuthenticationProtocol = AuthenticationProtocol.SHA1, PrivacyPassword = "trapsecret", PrivacyProtocol = PrivacyProtocol.AES128 };
                v3.Variables.Add(new Variable("1.3.6.1.6.3.1.1.4.1.0", new Dart.Snmp.SimpleType.ObjectIdentifier("1.3.6.1.4.1.4458.1000.0.1")));
                agent.Send(v3, new Dart.Snmp.IPEndPoint(IPAddress.Loopback, _service.TrapPort));
            }
            var forwarded = Assert.IsType<NotificationMessage>(_service.NextForwarded());
            Assert.Equal(SnmpVersion.Two, forwarded.Version);
            Assert.Equal("public", forwarded.Community);
        }

        /// <summary>
        /// Climbs parent directories from the test binaries until it finds the folder that holds
        /// the solution file.
        /// </summary>
        private static string FindRoot()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!File.Exists(Path.Combine(dir.FullName, "RadioLinkManager.sln"))) dir = dir.Parent;
            return dir.FullName;
        }
    }
}
