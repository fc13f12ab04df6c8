// Part of the UPnP stand-in (see UPnPSmartControlPoint.cs): the control point's GENA callback
// server. One HTTP listener on 127.0.0.1 per process takes the devices' NOTIFY messages and hands
// each to the subscribed service named by its path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Intel.UPNP
{
    internal static class EventListener
    {
        private static HttpListener listener;
        private static string prefix;
        private static readonly Dictionary<string, UPnPService> services = new Dictionary<string, UPnPService>();

        /// <summary>The callback URL for the service's NOTIFY messages.</summary>
        public static string Register(UPnPService service)
        {
            lock (services)
            {
                if (listener == null) Start();
                foreach (KeyValuePair<string, UPnPService> s in services)
                    if (s.Value == service) return prefix + s.Key;
                string path = Guid.NewGuid().ToString("N");
                services[path] = service;
                return prefix + path;
            }
        }

        public static void Unregister(UPnPService service)
        {
            lock (services)
                foreach (KeyValuePair<string, UPnPService> s in new List<KeyValuePair<string, UPnPService>>(services))
                    if (s.Value == service) services.Remove(s.Key);
        }

        private static void Start()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // The callback URL names the loopback address, so only devices on this machine can
            // deliver NOTIFY to it, whereas a control point on a network has to give each device a
            // callback address that the device can reach.
            prefix = "http://127.0.0.1:" + port + "/";
            listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Thread t = new Thread(Serve) { IsBackground = true, Name = "GENA NOTIFY listener" };
            t.Start();
        }

        private static void Serve()
        {
            while (true)
            {
                HttpListenerContext c = listener.GetContext();
                UPnPService service;
                lock (services) services.TryGetValue(c.Request.Url.AbsolutePath.Trim('/'), out service);
                c.Response.StatusCode = service != null && c.Request.HttpMethod == "NOTIFY" ? 200 : 412;
                string body = new StreamReader(c.Request.InputStream).ReadToEnd();
                c.Response.Close();
                if (c.Response.StatusCode != 200) continue;
                try
                {
                    service.OnNotify(body);
                }
                catch (Exception) { }
            }
        }
    }
}
