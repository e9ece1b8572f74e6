using System;
using System.Net.Sockets;
using System.Text;

namespace OutdoorTest
{
    /// <summary>
    /// Telnet client for the radio unit, written from its one caller (Program.ReceiverConnect and
    /// the Cmd calls). It connects over TCP, refuses every telnet option, answers the login and
    /// password prompts and learns the shell prompt; Cmd sends one line and returns what the unit
    /// prints until the prompt comes back.
    /// The address is "host" (port 23) or "host:port", so a run can point it at a stand-in.
    /// </summary>
    public class CTelnetClient
    {
        public enum EMode
        {
            Normal
        }

        private const int DefaultCmdTimeoutMs = 30000;
        private const byte IAC = 255, DONT = 254, DO = 253, WONT = 252, WILL = 251, SB = 250, SE = 240;

        private readonly EMode m_mode;
        private readonly string m_host;
        private readonly int m_port = 23;
        private readonly string m_user;
        private readonly string m_password;
        private TcpClient m_client;
        private NetworkStream m_stream;
        private string m_prompt;
        private readonly StringBuilder m_pending = new StringBuilder();

        public CTelnetClient(EMode mode, string ip, string user, string password)
        {
            m_mode = mode;
            m_host = ip;
            int colon = ip.LastIndexOf(':');
            if (colon > 0 && ip.IndexOf(':') == colon)
            {
                m_host = ip.Substring(0, colon);
                m_port = int.Parse(ip.Substring(colon + 1));
            }
            m_user = user;
            m_password = password;
        }

        /// <summary>Connects and logs in. Returns the text the unit sent; on failure the reason, and IsConnected() is false.</summary>
        public string Login(int timeoutMs)
        {
            DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeoutMs);
            StringBuilder seen = new StringBuilder();
            try
            {
                m_client = new TcpClient();
                if (!m_client.ConnectAsync(m_host, m_port).Wait(timeoutMs))
                    throw new TimeoutException("no answer from " + m_host + ":" + m_port);
                m_stream = m_client.GetStream();

                seen.Append(ReadUntil(s => s.TrimEnd().EndsWith("ogin:"), deadline));
                Send(m_user + "\r\n");
                seen.Append(ReadUntil(s => s.TrimEnd().EndsWith("assword:"), deadline));
                Send(m_password + "\r\n");
                string text = ReadUntil(s => IsPromptEnd(s) || s.TrimEnd().EndsWith("ogin:"), deadline);
                seen.Append(text);
                if (text.TrimEnd().EndsWith("ogin:"))
                    throw new UnauthorizedAccessException("login refused");

                int lineStart = text.LastIndexOf('\n') + 1;
                m_prompt = text.Substring(lineStart);
                return seen.ToString();
            }
            catch (Exception ex)
            {
                Close();
                return seen + ex.GetBaseException().Message;
            }
        }

        public bool IsConnected()
        {
            return m_prompt != null && m_client != null && m_client.Connected;
        }

        /// <summary>Sends one command line and returns the unit's output without the echo and the prompt. timeout -1: 30 s.</summary>
        public string Cmd(string command, int timeout)
        {
            if (!IsConnected())
                throw new InvalidOperationException("not logged in");
            DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeout < 0 ? DefaultCmdTimeoutMs : timeout);
            Send(command + "\r\n");
            string text = ReadUntil(s => s.EndsWith(m_prompt), deadline);
            text = text.Substring(0, text.Length - m_prompt.Length);
            if (text.StartsWith(command + "\r\n"))
                text = text.Substring(command.Length + 2);
            return text;
        }

        private static bool IsPromptEnd(string s)
        {
            string t = s.TrimEnd(' ');
            return t.Length > 0 && "#$>".IndexOf(t[t.Length - 1]) >= 0;
        }

        private void Send(string text)
        {
            byte[] data = Encoding.ASCII.GetBytes(text);
            m_stream.Write(data, 0, data.Length);
        }

        /// <summary>Reads text until done(text) holds; telnet commands are taken out and options refused.</summary>
        private string ReadUntil(Func<string, bool> done, DateTime deadline)
        {
            byte[] buffer = new byte[4096];
            while (!done(m_pending.ToString()))
            {
                int left = (int)(deadline - DateTime.UtcNow).TotalMilliseconds;
                if (left <= 0)
                    throw new TimeoutException("unit did not answer in time");
                m_client.ReceiveTimeout = left;
                int n;
                try
                {
                    n = m_stream.Read(buffer, 0, buffer.Length);
                }
                catch (System.IO.IOException)
                {
                    throw new TimeoutException("unit did not answer in time");
                }
                if (n == 0)
                {
                    Close();
                    throw new System.IO.IOException("unit closed the connection");
                }
                Decode(buffer, n);
            }
            string text = m_pending.ToString();
            m_pending.Length = 0;
            return text;
        }

        private int m_iacState; // 0 text, 1 after IAC, 2 option byte follows, 3 inside SB, 4 IAC inside SB
        private byte m_verb;

        private void Decode(byte[] buffer, int n)
        {
            for (int i = 0; i < n; i++)
            {
                byte b = buffer[i];
                switch (m_iacState)
                {
                    case 0:
                        if (b == IAC) m_iacState = 1;
                        else if (b != 0) m_pending.Append((char)b);
                        break;
                    case 1:
                        if (b == IAC) { m_pending.Append((char)b); m_iacState = 0; }
                        else if (b == DO || b == DONT || b == WILL || b == WONT) { m_verb = b; m_iacState = 2; }
                        else if (b == SB) m_iacState = 3;
                        else m_iacState = 0;
                        break;
                    case 2:
                        // Refuse everything: WONT for DO, DONT for WILL; DONT/WONT need no answer.
                        if (m_verb == DO) m_stream.Write(new byte[] { IAC, WONT, b }, 0, 3);
                        else if (m_verb == WILL) m_stream.Write(new byte[] { IAC, DONT, b }, 0, 3);
                        m_iacState = 0;
                        break;
                    case 3:
                        if (b == IAC) m_iacState = 4;
                        break;
                    case 4:
                        m_iacState = b == SE ? 0 : 3;
                        break;
                }
            }
        }

        private void Close()
        {
            m_prompt = null;
            if (m_client != null)
                m_client.Close();
        }
    }
}
