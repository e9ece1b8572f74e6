// Stand-in for the working-order server of the field tool (WinTouch), for 009's
// HttpCommunicationHelper: an HTTP server on 127.0.0.1 that serves what that client asks for.
//   GET  /{RsyncServer|RsyncServerTest}/api/WorkingOrders?workingOrderType=..&projectID=..&lastUpdated=..
//        &hostName=..&majorInterfaceVersion=..&minorInterfaceVersion=..&clientVersion=..
//        -> the project's working-order file <folder>/<projectID>.wo as it is kept (200), 304 when it has
//           not changed since lastUpdated (yyyyMMddHHmmss, "0" = never), 204 when it holds no orders
//           (empty file), 500 "ProjectNotFound" when there is none.
//   POST /{RsyncServer|RsyncServerTest}/api/WorkingOrders?workingOrderType=..&projectID=..&workingOrderID=..
//        &majorInterfaceVersion=..&minorInterfaceVersion=..&hostName=..  with a multipart/form-data body whose
//        part "content.stream" is a result file -> stored as <folder>/Results/<projectID>/<file name> (200).
// The client sends no login or token, so none is asked for.
// Start: mono WorkOrderServer.exe <port> <folder>   (port 0 picks a free one; it prints the port)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;

namespace WorkOrderServer
{
    public class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8089;
            string folder = args.Length > 1 ? args[1] : "WorkOrders";
            var server = new OrderServer(port, folder);
            server.Start();
            Console.WriteLine("WorkOrderServer on http://127.0.0.1:" + server.Port + "/ serving " + Path.GetFullPath(folder));
            Thread.Sleep(Timeout.Infinite);
        }
    }

    /// <summary>The server: one request at a time from HttpListener, answered from the folder it keeps.</summary>
    public class OrderServer : IDisposable
    {
        public const string TimeStampFormat = "yyyyMMddHHmmss";
        private readonly HttpListener _listener = new HttpListener();
        private Thread _thread;

        public OrderServer(int port, string folder)
        {
            Port = port == 0 ? FreePort() : port;
            Folder = Path.GetFullPath(folder);
            Directory.CreateDirectory(Folder);
            _listener.Prefixes.Add("http://127.0.0.1:" + Port + "/");
        }

        public int Port { get; private set; }

        /// <summary>Holds the projects' order files (&lt;projectID&gt;.wo) and Results/&lt;projectID&gt;/.</summary>
        public string Folder { get; private set; }

        /// <summary>Each request as "METHOD path?query", in order.</summary>
        public List<string> Requests { get; } = new List<string>();

        public string OrdersFile(int projectId)
        {
            return Path.Combine(Folder, projectId + ".wo");
        }

        public string ResultsFolder(int projectId)
        {
            return Path.Combine(Folder, "Results", projectId.ToString(CultureInfo.InvariantCulture));
        }

        public void Start()
        {
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true, Name = "WorkOrderServer" };
            _thread.Start();
        }

        public void Dispose()
        {
            _listener.Close();
        }

        private static int FreePort()
        {
            var probe = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    Answer(context.Request, context.Response);
                }
                catch (Exception ex)
                {
                    Reply(context.Response, HttpStatusCode.InternalServerError, ex.Message);
                }
            }
        }

        private void Answer(HttpListenerRequest request, HttpListenerResponse response)
        {
            lock (Requests)
                Requests.Add(request.HttpMethod + " " + request.Url.PathAndQuery);
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/');
            if (path.Length != 3 || (path[0] != "RsyncServer" && path[0] != "RsyncServerTest")
                || path[1] != "api" || !path[2].Equals("WorkingOrders", StringComparison.OrdinalIgnoreCase))
            {
                Reply(response, HttpStatusCode.NotFound, "Unknown resource");
                return;
            }
            int projectId;
            if (!int.TryParse(request.QueryString["projectID"], out projectId))
            {
                Reply(response, HttpStatusCode.BadRequest, "projectID missing");
                return;
            }
            string orders = OrdersFile(projectId);
            if (!File.Exists(orders))
            {
                Reply(response, HttpStatusCode.InternalServerError, "ProjectNotFound");
                return;
            }
            if (request.HttpMethod == "GET")
                SendOrders(request, response, orders);
            else if (request.HttpMethod == "POST")
                StoreResult(request, response, projectId);
            else
                Reply(response, HttpStatusCode.MethodNotAllowed, "GET or POST");
        }

        private static void SendOrders(HttpListenerRequest request, HttpListenerResponse response, string orders)
        {
            string stamp = File.GetLastWriteTimeUtc(orders).ToString(TimeStampFormat, CultureInfo.InvariantCulture);
            string lastUpdated = request.QueryString["lastUpdated"] ?? "0";
            if (lastUpdated != "0" && string.CompareOrdinal(lastUpdated, stamp) >= 0)
            {
                Reply(response, HttpStatusCode.NotModified, (byte[])null);
                return;
            }
            byte[] content = File.ReadAllBytes(orders);
            if (content.Length == 0)
            {
                Reply(response, HttpStatusCode.NoContent, (byte[])null);
                return;
            }
            response.ContentType = "application/xml";
            Reply(response, HttpStatusCode.OK, content);
        }

        /// <summary>Takes the part "content.stream" of the multipart body and keeps it under its file name.</summary>
        private void StoreResult(HttpListenerRequest request, HttpListenerResponse response, int projectId)
        {
            string boundary = (request.ContentType ?? string.Empty).Split(';')
                .Select(p => p.Trim()).Where(p => p.StartsWith("boundary=", StringComparison.OrdinalIgnoreCase))
                .Select(p => p.Substring("boundary=".Length).Trim('"')).FirstOrDefault();
            if (boundary == null)
            {
                Reply(response, HttpStatusCode.UnsupportedMediaType, "multipart/form-data expected");
                return;
            }
            var body = new MemoryStream();
            request.InputStream.CopyTo(body);
            foreach (Part part in Parts(body.ToArray(), boundary))
            {
                if (part.Name != "content.stream" || string.IsNullOrEmpty(part.FileName))
                    continue;
                string folder = ResultsFolder(projectId);
                Directory.CreateDirectory(folder);
                File.WriteAllBytes(Path.Combine(folder, Path.GetFileName(part.FileName)), part.Content);
                Reply(response, HttpStatusCode.OK, "Result stored");
                return;
            }
            Reply(response, HttpStatusCode.UnsupportedMediaType, "no part content.stream with a file");
        }

        private sealed class Part
        {
            public string Name;
            public string FileName;
            public byte[] Content;
        }

        private static IEnumerable<Part> Parts(byte[] body, string boundary)
        {
            byte[] delimiter = Encoding.ASCII.GetBytes("--" + boundary);
            int start = IndexOf(body, delimiter, 0);
            while (start >= 0)
            {
                int headerStart = start + delimiter.Length + 2; // past CRLF (or "--" at the end)
                if (headerStart > body.Length || body[start + delimiter.Length] == '-')
                    yield break;
                int headerEnd = IndexOf(body, Encoding.ASCII.GetBytes("\r\n\r\n"), headerStart);
                int next = IndexOf(body, delimiter, headerStart);
                if (headerEnd < 0 || next < 0)
                    yield break;
                string headers = Encoding.UTF8.GetString(body, headerStart, headerEnd - headerStart);
                int contentStart = headerEnd + 4;
                int contentLength = next - 2 - contentStart; // the CRLF before the delimiter
                var part = new Part { Content = new byte[Math.Max(0, contentLength)] };
                Array.Copy(body, contentStart, part.Content, 0, part.Content.Length);
                foreach (string line in headers.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
                {
                    if (!line.StartsWith("Content-Disposition", StringComparison.OrdinalIgnoreCase))
                        continue;
                    part.Name = Parameter(line, "name");
                    part.FileName = Parameter(line, "filename");
                }
                yield return part;
                start = next;
            }
        }

        private static string Parameter(string header, string name)
        {
            foreach (string item in header.Split(';').Skip(1))
            {
                string[] pair = item.Trim().Split(new[] { '=' }, 2);
                if (pair.Length == 2 && pair[0].Equals(name, StringComparison.OrdinalIgnoreCase))
                    return pair[1].Trim('"');
            }
            return null;
        }

        private static int IndexOf(byte[] data, byte[] pattern, int from)
        {
            for (int i = from; i <= data.Length - pattern.Length; i++)
            {
                int j = 0;
                while (j < pattern.Length && data[i + j] == pattern[j])
                    j++;
                if (j == pattern.Length)
                    return i;
            }
            return -1;
        }

        private static void Reply(HttpListenerResponse response, HttpStatusCode status, string text)
        {
            Reply(response, status, text == null ? null : Encoding.UTF8.GetBytes(text));
        }

        private static void Reply(HttpListenerResponse response, HttpStatusCode status, byte[] content)
        {
            response.StatusCode = (int)status;
            if (content != null && status != HttpStatusCode.NoContent && status != HttpStatusCode.NotModified)
            {
                response.ContentLength64 = content.Length;
                response.OutputStream.Write(content, 0, content.Length);
            }
            response.Close();
        }
    }
}
