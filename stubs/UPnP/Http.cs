// Part of the UPnP stand-in (see UPnPSmartControlPoint.cs): one HTTP/1.1 request over a TCP
// connection, as description/SCPD fetch, SOAP and GENA use it (GET, POST, SUBSCRIBE, UNSUBSCRIBE).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace Intel.UPNP
{
    internal class HttpReply
    {
        public int Status;
        public Dictionary<string, string> Headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public string Body = "";
        public string LocalAddress;
    }

    internal static class Http
    {
        public static HttpReply Request(string method, Uri url, string body, params string[] headers)
        {
            using (TcpClient tcp = new TcpClient())
            {
                tcp.ReceiveTimeout = tcp.SendTimeout = 10000;
                tcp.Connect(url.Host, url.Port);
                NetworkStream stream = tcp.GetStream();
                byte[] content = Encoding.UTF8.GetBytes(body ?? "");
                StringBuilder head = new StringBuilder();
                head.Append(method).Append(' ').Append(url.PathAndQuery).Append(" HTTP/1.1\r\n");
                head.Append("HOST: ").Append(url.Authority).Append("\r\n");
                foreach (string h in headers) head.Append(h).Append("\r\n");
                head.Append("CONTENT-LENGTH: ").Append(content.Length).Append("\r\nCONNECTION: close\r\n\r\n");
                byte[] headBytes = Encoding.ASCII.GetBytes(head.ToString());
                stream.Write(headBytes, 0, headBytes.Length);
                stream.Write(content, 0, content.Length);

                HttpReply reply = new HttpReply { LocalAddress = ((System.Net.IPEndPoint)tcp.Client.LocalEndPoint).Address.ToString() };
                string statusLine = ReadLine(stream);
                string[] parts = statusLine.Split(' ');
                reply.Status = parts.Length > 1 ? int.Parse(parts[1]) : 0;
                for (string line = ReadLine(stream); line.Length > 0; line = ReadLine(stream))
                {
                    int colon = line.IndexOf(':');
                    if (colon > 0) reply.Headers[line.Substring(0, colon).Trim()] = line.Substring(colon + 1).Trim();
                }
                MemoryStream data = new MemoryStream();
                string length;
                byte[] buffer = new byte[8192];
                // A body sent with chunked transfer coding is not decoded here, so its chunk-size
                // lines stay in Body, whereas an HTTP/1.1 client has to accept and decode chunked
                // replies.
                if (reply.Headers.TryGetValue("Content-Length", out length))
                {
                    for (int left = int.Parse(length), n; left > 0 && (n = stream.Read(buffer, 0, Math.Min(left, buffer.Length))) > 0; left -= n)
                        data.Write(buffer, 0, n);
                }
                else
                {
                    for (int n; (n = stream.Read(buffer, 0, buffer.Length)) > 0; ) data.Write(buffer, 0, n);
                }
                reply.Body = Encoding.UTF8.GetString(data.ToArray());
                return reply;
            }
        }

        private static string ReadLine(Stream stream)
        {
            StringBuilder line = new StringBuilder();
            for (int b = stream.ReadByte(); b >= 0 && b != '\n'; b = stream.ReadByte())
                if (b != '\r') line.Append((char)b);
            return line.ToString();
        }
    }
}
