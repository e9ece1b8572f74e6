// Stand-in for the Loggly client (Loggly namespace): LogglyEvent with its syslog header and data,
// and LogglyClient, which sends each event as one RFC 3164 syslog line over TCP to the endpoint
// in LogglyConfig.Instance.Transport (newline framed, connection kept and reopened on failure).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net.Sockets;
using System.Text;
using Loggly.Config;

namespace Loggly
{
    /// <summary>Syslog severity (0..7); any enum converts by its number.</summary>
    public struct Level
    {
        public int Value;

        public static implicit operator Level(Enum value)
        {
            return new Level { Value = Convert.ToInt32(value, CultureInfo.InvariantCulture) };
        }
    }

    /// <summary>Syslog facility (0..23); any enum converts by its number.</summary>
    public struct Facility
    {
        public int Value;

        public static implicit operator Facility(Enum value)
        {
            return new Facility { Value = Convert.ToInt32(value, CultureInfo.InvariantCulture) };
        }
    }

    public class SyslogHeader
    {
        public Level Level { get; set; } = new Level { Value = 6 };
        public Facility Facility { get; set; } = new Facility { Value = 1 };
    }

    public class LogglyEvent
    {
        public SyslogHeader Syslog { get; } = new SyslogHeader();
        public List<object> Data { get; } = new List<object>();
        public DateTime Timestamp { get; set; } = DateTime.Now;
    }

    public interface ILogglyClient
    {
        void Log(LogglyEvent logglyEvent);
    }

    public class LogglyClient : ILogglyClient
    {
        private readonly object m_lock = new object();
        private readonly TransportConfiguration m_transport;
        private TcpClient m_client;

        /// <summary>Takes the transport configured at the time it is created.</summary>
        public LogglyClient()
        {
            m_transport = LogglyConfig.Instance.Transport;
            if (m_transport == null)
            {
                throw new InvalidOperationException("LogglyConfig.Instance.Transport is not set.");
            }
        }

        /// <summary>
        /// Sends "&lt;PRI&gt;MMM dd HH:mm:ss host app: data" with PRI = facility * 8 + severity.
        /// A failed send is retried once on a new connection, then the exception is thrown.
        /// </summary>
        public void Log(LogglyEvent logglyEvent)
        {
            int pri = (logglyEvent.Syslog.Facility.Value * 8) + logglyEvent.Syslog.Level.Value;
            string time = logglyEvent.Timestamp.ToString("MMM ", CultureInfo.InvariantCulture)
                          + logglyEvent.Timestamp.Day.ToString(CultureInfo.InvariantCulture).PadLeft(2)
                          + logglyEvent.Timestamp.ToString(" HH:mm:ss", CultureInfo.InvariantCulture);
            string line = "<" + pri + ">" + time + " " + Environment.MachineName + " "
                          + LogglyConfig.Instance.ApplicationName + ": " + string.Join(" ", logglyEvent.Data) + "\n";
            byte[] bytes = Encoding.UTF8.GetBytes(line);
            lock (m_lock)
            {
                try
                {
                    Send(bytes);
                }
                catch (Exception)
                {
                    Close();
                    Send(bytes);
                }
            }
        }

        private void Send(byte[] bytes)
        {
            if (m_client == null || !m_client.Connected)
            {
                Close();
                m_client = new TcpClient();
                m_client.Connect(m_transport.EndpointHostname, m_transport.EndpointPort);
            }
            NetworkStream stream = m_client.GetStream();
            stream.Write(bytes, 0, bytes.Length);
            stream.Flush();
        }

        private void Close()
        {
            if (m_client != null)
            {
                m_client.Close();
                m_client = null;
            }
        }
    }
}
