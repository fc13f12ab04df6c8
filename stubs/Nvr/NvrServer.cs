// NvrStandIn: a plain stand-in for the NVR ("Zerver"), the HTTP CGI server that is outside the project.
// It listens on 127.0.0.1:<port>, checks Basic authentication against the user and password it was
// started with, holds a few cameras and a clock, and answers the CGI calls from that state.
//
// How to add a CGI (each developer in a file of their own in this folder, no edit of this file):
//     public partial class NvrServer {
//         [Cgi("/vz-cgi/myCgi")]
//         void MyCgi(NvrRequest r) { r.Reply("TRUE"); }          // r.Camera, r.Query("x"), r.Int("x", 0)
//     }
// The handler table is filled by reflection from every [Cgi] method (the key is the URL path, any
// case; a path claimed twice throws at construction). A handler that streams writes to r.Output and returns when done; the response is closed after.
// Methods marked [NvrStart] / [NvrStop] run when the server starts / stops (e.g. an RTSP source beside it).
// Shared state: Cameras (NvrCamera.DrawFrame draws a camera's JPEG frame for a time), Now (the NVR's clock),
// RecordedSince (recordings exist from then to Now), LiveUids (live streams by UID: touchLiveUID/killLiveMjpg
// act on it, a stream ends when its UID is gone). Calls for tests and examples: SendAlert(kind, cam),
// GoDown() / ComeBack() (the NVR stops answering / answers again on the same port).
// Start from the command line: mono NvrStandIn.exe [port] [user] [password]
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;

namespace NvrStandIn
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed class CgiAttribute : Attribute
    {
        public readonly string Path;
        public CgiAttribute(string path) { Path = path; }
    }

    [AttributeUsage(AttributeTargets.Method)]
    public sealed class NvrStartAttribute : Attribute { }

    [AttributeUsage(AttributeTargets.Method)]
    public sealed class NvrStopAttribute : Attribute { }

    public partial class NvrServer : IDisposable
    {
        public readonly int Port;
        public readonly string User;
        public readonly string Password;
        public readonly List<NvrCamera> Cameras = new List<NvrCamera>();
        /// <summary>The NVR's clock runs this far from the machine's.</summary>
        public TimeSpan ClockOffset = TimeSpan.Zero;
        public DateTime Now { get { return DateTime.Now + ClockOffset; } }
        /// <summary>Address as the parts take it in their NvrIP/ZerverIP settings.</summary>
        public string Address { get { return "127.0.0.1:" + Port; } }
        public bool IsDown { get { return listener == null; } }

        private readonly Dictionary<string, Action<NvrRequest>> handlers =
            new Dictionary<string, Action<NvrRequest>>(StringComparer.OrdinalIgnoreCase);
        private readonly List<MethodInfo> startHooks = new List<MethodInfo>(), stopHooks = new List<MethodInfo>();
        private readonly HashSet<HttpListenerContext> open = new HashSet<HttpListenerContext>();
        private HttpListener listener;

        /// <summary>The cameras wired to the NVR; discoverCameras brings deleted ones back.</summary>
        public readonly int Wired;
        /// <summary>Recordings exist from this time up to Now.</summary>
        public DateTime RecordedSince;

        public NvrServer(int port, string user, string password, int cameras = 4)
        {
            Port = port; User = user; Password = password; Wired = cameras;
            RecordedSince = DateTime.Now.AddHours(-1);
            for (int i = 0; i < cameras; i++) Cameras.Add(new NvrCamera(i));
            foreach (var m in GetType().GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
            {
                foreach (CgiAttribute a in m.GetCustomAttributes(typeof(CgiAttribute), false))
                    handlers.Add(a.Path, (Action<NvrRequest>)Delegate.CreateDelegate(typeof(Action<NvrRequest>), this, m));
                if (m.IsDefined(typeof(NvrStartAttribute), false)) startHooks.Add(m);
                if (m.IsDefined(typeof(NvrStopAttribute), false)) stopHooks.Add(m);
            }
        }

        /// <summary>Starts listening on 127.0.0.1:Port and runs the [NvrStart] hooks.</summary>
        public NvrServer Start()
        {
            Listen();
            foreach (var m in startHooks) m.Invoke(this, null);
            return this;
        }

        public void Stop()
        {
            foreach (var m in stopHooks) m.Invoke(this, null);
            GoDown();
        }

        public void Dispose() { Stop(); }

        /// <summary>The NVR goes down: it stops listening and drops every open connection.</summary>
        public void GoDown()
        {
            var l = listener;
            listener = null;
            if (l == null) return;
            lock (open)
            {
                foreach (var c in open) try { c.Response.Abort(); } catch { }
                open.Clear();
            }
            try { l.Close(); } catch { }
        }

        /// <summary>The NVR comes back on the same port.</summary>
        public void ComeBack() { if (listener == null) Listen(); }

        private void Listen()
        {
            var l = new HttpListener();
            l.Prefixes.Add("http://127.0.0.1:" + Port + "/");
            l.Start();
            listener = l;
            new Thread(() => Accept(l)) { IsBackground = true, Name = "NvrStandIn" }.Start();
        }

        private void Accept(HttpListener l)
        {
            while (l.IsListening)
            {
                HttpListenerContext c;
                try { c = l.GetContext(); } catch { return; }
                new Thread(() => Serve(c)) { IsBackground = true }.Start();
            }
        }

        private void Serve(HttpListenerContext c)
        {
            lock (open) open.Add(c);
            try
            {
                if (!Authorized(c.Request.Headers["Authorization"]))
                {
                    c.Response.StatusCode = 401;
                    c.Response.AddHeader("WWW-Authenticate", "Basic realm=\"NVR\"");
                    Write(c.Response, Encoding.ASCII.GetBytes("Unauthorized"), "text/plain");
                    return;
                }
                Action<NvrRequest> h;
                if (!handlers.TryGetValue(c.Request.Url.AbsolutePath, out h))
                {
                    c.Response.StatusCode = 404;
                    Write(c.Response, Encoding.ASCII.GetBytes("Not found"), "text/plain");
                    return;
                }
                h(new NvrRequest(this, c));
            }
            catch (Exception e)
            {
                try { c.Response.StatusCode = 500; Write(c.Response, Encoding.UTF8.GetBytes(e.Message), "text/plain"); } catch { }
            }
            finally
            {
                lock (open) open.Remove(c);
                try { c.Response.Close(); } catch { }
            }
        }

        private bool Authorized(string header)
        {
            if (header == null || !header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase)) return false;
            try
            {
                return Encoding.ASCII.GetString(Convert.FromBase64String(header.Substring(6).Trim())) == User + ":" + Password;
            }
            catch (FormatException) { return false; }
        }

        internal static void Write(HttpListenerResponse r, byte[] body, string type)
        {
            r.ContentType = type;
            r.ContentLength64 = body.Length;
            r.OutputStream.Write(body, 0, body.Length);
        }

        /// <summary>The camera with this index, or null.</summary>
        public NvrCamera Camera(int index)
        {
            lock (Cameras) return Cameras.Find(c => c.Index == index);
        }

        /// <summary>A TCP port of 127.0.0.1 that is free now.</summary>
        public static int FreePort()
        {
            var l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : FreePort();
            using (var s = new NvrServer(port, args.Length > 1 ? args[1] : "admin", args.Length > 2 ? args[2] : "admin").Start())
            {
                Console.WriteLine("NVR stand-in on http://" + s.Address + "/ (" + s.Cameras.Count + " cameras); Enter stops it.");
                Console.ReadLine();
            }
        }
    }

    /// <summary>One CGI call: the query, the camera it names and the ways to answer.</summary>
    public sealed class NvrRequest
    {
        public readonly NvrServer Server;
        public readonly HttpListenerContext Context;

        public NvrRequest(NvrServer server, HttpListenerContext context) { Server = server; Context = context; }

        public string Query(string name) { return Context.Request.QueryString[name]; }

        public int Int(string name, int otherwise)
        {
            int v;
            return int.TryParse((Query(name) ?? "").Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out v) ? v : otherwise;
        }

        /// <summary>The camera named by camIndex or cameraIndex; null when there is none.</summary>
        public NvrCamera Camera
        {
            get { return Server.Camera(Int("camIndex", Int("cameraIndex", -1))); }
        }

        public Stream Output { get { return Context.Response.OutputStream; } }

        public void Reply(string text, string type = "text/plain") { Reply(Encoding.UTF8.GetBytes(text), type); }

        public void Reply(byte[] body, string type) { NvrServer.Write(Context.Response, body, type); }

        public void Fail(int status, string text)
        {
            Context.Response.StatusCode = status;
            Reply(text);
        }
    }
}
