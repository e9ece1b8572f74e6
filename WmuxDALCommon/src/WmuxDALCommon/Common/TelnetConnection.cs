// Telnet client of the project (namespace of its users: the console relay Common/Program and
// Services/TelnetAuthentificationService). Written from its callers: connect, log in with user
// and password and get the unit's answer, read, write lines. Telnet option requests of the unit
// are refused (plain line mode).
using System;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace WmuxDALCommon.Common
{
    public class TelnetConnection : IDisposable
    {
        private const byte IAC = 255, DONT = 254, DO = 253, WONT = 252, WILL = 251, SB = 250, SE = 240;
        /// <summary>How long the unit may stay silent before a read ends, once it has started answering.</summary>
        private const int QuietMs = 150;

        private readonly TcpClient _client;
        private readonly NetworkStream _stream;
        private int _timeoutMs = 100;

        public TelnetConnection(string hostname, int port)
        {
            _client = new TcpClient(hostname, port);
            _stream = _client.GetStream();
        }

        public bool IsConnected
        {
            get { return _client.Connected; }
        }

        /// <summary>
        /// Answers the unit's login and password prompts, waiting up to loginTimeOutMs for each;
        /// returns what the unit sent after the password (its greeting, status lines and prompt).
        /// </summary>
        public string Login(string username, string password, int loginTimeOutMs)
        {
            int previous = _timeoutMs;
            _timeoutMs = loginTimeOutMs;
            try
            {
                string text = ReadUntilPrompt();
                if (!text.TrimEnd().EndsWith(":"))
                    throw new IOException("No login prompt from the unit: " + text);
                WriteLine(username);

                text = ReadUntilPrompt();
                if (!text.TrimEnd().EndsWith(":"))
                    throw new IOException("No password prompt from the unit: " + text);
                WriteLine(password);

                return Read();
            }
            finally
            {
                _timeoutMs = previous;
            }
        }

        public void WriteLine(string cmd)
        {
            Write(cmd + "\r\n");
        }

        public void Write(string cmd)
        {
            if (!_client.Connected)
                return;
            byte[] data = Encoding.ASCII.GetBytes(cmd.Replace("\xFF", "\xFF\xFF"));
            _stream.Write(data, 0, data.Length);
        }

        /// <summary>
        /// What the unit sends: waits up to the timeout for it to start, then reads until it stays
        /// silent; empty when it sends nothing.
        /// </summary>
        public string Read()
        {
            if (!_client.Connected)
                return null;
            var text = new StringBuilder();
            DateTime deadline = DateTime.Now.AddMilliseconds(_timeoutMs);
            while (DateTime.Now < deadline && !_stream.DataAvailable && _client.Connected)
                Thread.Sleep(10);
            DateTime quietUntil = DateTime.Now.AddMilliseconds(QuietMs);
            while (_client.Connected && DateTime.Now < quietUntil)
            {
                if (_stream.DataAvailable)
                {
                    ParseTelnet(text);
                    quietUntil = DateTime.Now.AddMilliseconds(QuietMs);
                }
                else
                {
                    Thread.Sleep(10);
                }
            }
            return text.ToString();
        }

        /// <summary>Reads until the text ends in a prompt (':') or the timeout passes.</summary>
        private string ReadUntilPrompt()
        {
            var text = new StringBuilder();
            DateTime deadline = DateTime.Now.AddMilliseconds(_timeoutMs);
            while (DateTime.Now < deadline && _client.Connected)
            {
                text.Append(Read());
                if (text.ToString().TrimEnd().EndsWith(":"))
                    break;
            }
            return text.ToString();
        }

        /// <summary>Moves the available bytes into text; refuses every option the unit asks for.</summary>
        private void ParseTelnet(StringBuilder text)
        {
            while (_stream.DataAvailable)
            {
                int input = _stream.ReadByte();
                switch (input)
                {
                    case -1:
                        return;
                    case IAC:
                        int verb = _stream.ReadByte();
                        if (verb == IAC)
                        {
                            text.Append((char)verb);
                        }
                        else if (verb == DO || verb == DONT || verb == WILL || verb == WONT)
                        {
                            int option = _stream.ReadByte();
                            if (option == -1)
                                return;
                            byte answer = verb == DO ? WONT : (verb == WILL ? DONT : (byte)0);
                            if (answer != 0)
                                _stream.Write(new[] { IAC, answer, (byte)option }, 0, 3);
                        }
                        else if (verb == SB)
                        {
                            int b;
                            while ((b = _stream.ReadByte()) != -1)
                                if (b == IAC && _stream.ReadByte() == SE)
                                    break;
                        }
                        break;
                    default:
                        text.Append((char)input);
                        break;
                }
            }
        }

        public void Dispose()
        {
            try
            {
                _stream.Dispose();
            }
            catch (IOException) { }
            _client.Close();
        }
    }
}
