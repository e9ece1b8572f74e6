// Stand-in for a radio unit's telnet service, for OutdoorTest (AlignmentDebugInfo.exe).
// It listens on 127.0.0.1 only, asks for login and password (user "service"), and answers
// `getattr` and the BSA_* table commands from the values it keeps in UnitTables. Users of its
// RadiusUsers table log in as RADIUS users (008 TelnetAuthentificationService, 019/009's RADIUS login).
// Start: mono TelnetUnit.exe <port> [password]   (port 0 picks a free one; it prints the port)
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace TelnetUnit
{
    public class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 2323;
            string password = args.Length > 1 ? args[1] : UnitServer.DefaultPassword;
            UnitServer unit = new UnitServer(port, password);
            unit.Start();
            Console.WriteLine("TelnetUnit listening on 127.0.0.1:" + unit.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }

    /// <summary>Telnet server on 127.0.0.1: one thread per session, login, then one command per line.</summary>
    public class UnitServer : IDisposable
    {
        /// <summary>The password that 002 Program sends (a placeholder in this copy of the code).</summary>
        public const string DefaultPassword = "<password>";
        public const string User = "service";
        private const string Prompt = "unit> ";
        private const byte IAC = 255, DO = 253, SB = 250, SE = 240, TERMINAL_TYPE = 24;

        private readonly TcpListener m_listener;
        private readonly string m_password;
        public readonly UnitTables Tables = new UnitTables();
        /// <summary>Users the unit's RADIUS server accepts (user, password); 008's telnet RADIUS login reads the status lines they get.</summary>
        public readonly Dictionary<string, string> RadiusUsers = new Dictionary<string, string>();
        /// <summary>The session timeout, in seconds, that a RADIUS login reports.</summary>
        public int RadiusSessionTimeout = 600;
        public int Port { get; private set; }

        public UnitServer(int port, string password)
        {
            m_listener = new TcpListener(IPAddress.Loopback, port);
            m_password = password;
        }

        public void Start()
        {
            m_listener.Start();
            Port = ((IPEndPoint)m_listener.LocalEndpoint).Port;
            new Thread(AcceptLoop) { IsBackground = true }.Start();
        }

        public void Dispose()
        {
            m_listener.Stop();
        }

        private void AcceptLoop()
        {
            try
            {
                while (true)
                {
                    TcpClient client = m_listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { } // listener stopped
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            {
                try
                {
                    NetworkStream stream = client.GetStream();
                    Send(stream, new byte[] { IAC, DO, TERMINAL_TYPE }); // the client may refuse it
                    bool loggedIn = false, radius = false;
                    for (int tries = 0; tries < 3 && !loggedIn; tries++)
                    {
                        Send(stream, "\r\nRadio unit (stand-in)\r\nlogin: ");
                        string user = ReadLine(stream);
                        Send(stream, "Password: ");
                        string password = ReadLine(stream);
                        string radiusPassword;
                        radius = user != null && RadiusUsers.TryGetValue(user, out radiusPassword) && password == radiusPassword;
                        loggedIn = radius || (user == User && password == m_password);
                        if (!loggedIn)
                            Send(stream, "\r\nLogin incorrect\r\n");
                    }
                    if (!loggedIn)
                        return;
                    if (radius)
                        Send(stream, "\r\n\r\nRADIUS  authentication ok\r\nAccess level: read-write\r\nSession timeout: " + RadiusSessionTimeout + " seconds\r\n");
                    Send(stream, "\r\nWelcome\r\n" + Prompt);
                    while (true)
                    {
                        string line = ReadLine(stream);
                        if (line == null || line == "exit" || line == "logout")
                            return;
                        string reply = line.Length == 0 ? "" : Tables.Execute(line);
                        Send(stream, reply + Prompt);
                    }
                }
                catch (System.IO.IOException) { } // client went away
            }
        }

        private static void Send(NetworkStream stream, string text)
        {
            Send(stream, Encoding.ASCII.GetBytes(text));
        }

        private static void Send(NetworkStream stream, byte[] data)
        {
            stream.Write(data, 0, data.Length);
        }

        /// <summary>Reads one line (without CR/LF); telnet commands are skipped. null when the client closed.</summary>
        private static string ReadLine(NetworkStream stream)
        {
            StringBuilder line = new StringBuilder();
            while (true)
            {
                int b = stream.ReadByte();
                if (b < 0)
                    return null;
                if (b == IAC)
                {
                    int verb = stream.ReadByte();
                    if (verb == SB)
                        while (!(stream.ReadByte() == IAC && stream.ReadByte() == SE)) { }
                    else if (verb >= 251 && verb <= 254)
                        stream.ReadByte(); // option byte
                    continue;
                }
                if (b == '\n')
                    return line.ToString().Trim();
                if (b != '\r' && b != 0)
                    line.Append((char)b);
            }
        }
    }
}
