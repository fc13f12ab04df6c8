// NvrStandIn: the NVR's live RTSP streams. Camera i is served at rtsp://127.0.0.1:(RtspBasePort + i)/camera<i>.sdp
// (the NVR's layout: 5554 + camera). Its stream is a test-pattern clip that ffmpeg encodes to MPEG-4 part 2 at
// the camera's size and frame rate at the first DESCRIBE; from PLAY until TEARDOWN the clip is sent in a loop as
// RTP over UDP (RFC 3016) under the session id that SETUP gave. Methods: OPTIONS, DESCRIBE, SETUP, PLAY,
// GET_PARAMETER, TEARDOWN. A port that is taken is left out.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        /// <summary>Camera i's RTSP port is RtspBasePort + i.</summary>
        public int RtspBasePort = 5554;
        /// <summary>Sessions set up and not torn down: id and camera index.</summary>
        public readonly Dictionary<string, int> RtspSessions = new Dictionary<string, int>();

        private readonly List<TcpListener> rtspListeners = new List<TcpListener>();
        private readonly List<TcpClient> rtspClients = new List<TcpClient>();
        private readonly Dictionary<string, RtspSession> rtspSessions = new Dictionary<string, RtspSession>();
        private static readonly Dictionary<string, RtspClip> rtspClips = new Dictionary<string, RtspClip>();
        private static readonly Random rtspIds = new Random();

        private sealed class RtspSession
        {
            public string Id;
            public UdpClient Udp;
            public IPEndPoint Client;
            public volatile bool Playing;
        }

        /// <summary>The clip's MPEG-4 headers (VOS, VO, VOL) and its pictures, each sent as one RTP frame.</summary>
        private sealed class RtspClip
        {
            public byte[] Config;
            public readonly List<byte[]> Frames = new List<byte[]>();
            public int Fps;
        }

        [NvrStart]
        private void StartRtsp()
        {
            foreach (NvrCamera cam in Cameras)
            {
                TcpListener l = new TcpListener(IPAddress.Loopback, RtspBasePort + cam.Index);
                try { l.Start(); }
                catch (SocketException) { continue; }
                lock (rtspListeners) rtspListeners.Add(l);
                NvrCamera c = cam;
                new Thread(() => AcceptRtsp(l, c)) { IsBackground = true, Name = "NvrStandIn RTSP" }.Start();
            }
        }

        [NvrStop]
        private void StopRtsp()
        {
            lock (rtspListeners)
            {
                foreach (TcpListener l in rtspListeners) l.Stop();
                rtspListeners.Clear();
                foreach (TcpClient c in rtspClients) c.Close();
                rtspClients.Clear();
            }
            lock (rtspSessions)
            {
                foreach (RtspSession s in rtspSessions.Values) { s.Playing = false; s.Udp.Close(); }
                rtspSessions.Clear();
                RtspSessions.Clear();
            }
        }

        private void AcceptRtsp(TcpListener l, NvrCamera cam)
        {
            while (true)
            {
                TcpClient c;
                try { c = l.AcceptTcpClient(); }
                catch (Exception) { return; }
                lock (rtspListeners) rtspClients.Add(c);
                new Thread(() => ServeRtsp(c, cam)) { IsBackground = true }.Start();
            }
        }

        private void ServeRtsp(TcpClient c, NvrCamera cam)
        {
            try
            {
                NetworkStream ns = c.GetStream();
                StreamReader r = new StreamReader(ns, Encoding.ASCII);
                string first;
                while ((first = r.ReadLine()) != null)
                {
                    string[] req = first.Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
                    if (req.Length < 3) continue;
                    Dictionary<string, string> h = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                    string line;
                    while (!string.IsNullOrEmpty(line = r.ReadLine()))
                    {
                        int k = line.IndexOf(':');
                        if (k > 0) h[line.Substring(0, k).Trim()] = line.Substring(k + 1).Trim();
                    }
                    if (h.ContainsKey("Content-Length")) r.ReadBlock(new char[int.Parse(h["Content-Length"])], 0, int.Parse(h["Content-Length"]));
                    string status = "200 OK", headers = "", body = "";
                    string session = h.ContainsKey("Session") ? h["Session"].Split(';')[0].Trim() : null;
                    RtspSession s = null;
                    if (session != null) lock (rtspSessions) rtspSessions.TryGetValue(session, out s);
                    switch (req[0].ToUpperInvariant())
                    {
                        case "OPTIONS":
                        case "GET_PARAMETER":
                            headers = "Public: OPTIONS, DESCRIBE, SETUP, PLAY, GET_PARAMETER, TEARDOWN\r\n";
                            break;
                        case "DESCRIBE":
                            if (!new Uri(req[1]).AbsolutePath.Equals("/camera" + cam.Index + ".sdp", StringComparison.OrdinalIgnoreCase))
                            {
                                status = "404 Not Found";
                                break;
                            }
                            RtspClip clip = Clip(cam);
                            body = "v=0\r\no=- 0 0 IN IP4 127.0.0.1\r\ns=" + cam.Name + "\r\nc=IN IP4 127.0.0.1\r\nt=0 0\r\n" +
                                "m=video 0 RTP/AVP 96\r\na=rtpmap:96 MP4V-ES/90000\r\na=fmtp:96 profile-level-id=" + clip.Config[4] +
                                ";config=" + BitConverter.ToString(clip.Config).Replace("-", "") + "\r\na=framerate:" + clip.Fps +
                                "\r\na=control:track1\r\n";
                            headers = "Content-Base: " + req[1] + "/\r\nContent-Type: application/sdp\r\n";
                            break;
                        case "SETUP":
                            string transport = h.ContainsKey("Transport") ? h["Transport"] : "";
                            int at = transport.IndexOf("client_port=");
                            if (at < 0 || transport.Contains("TCP"))
                            {
                                status = "461 Unsupported Transport";
                                break;
                            }
                            string[] ports = transport.Substring(at + 12).Split(';')[0].Split('-');
                            s = new RtspSession { Udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)) };
                            s.Client = new IPEndPoint(((IPEndPoint)c.Client.RemoteEndPoint).Address, int.Parse(ports[0]));
                            lock (rtspSessions)
                            {
                                lock (rtspIds) s.Id = rtspIds.Next(10000000, int.MaxValue).ToString();
                                rtspSessions[s.Id] = s;
                                RtspSessions[s.Id] = cam.Index;
                            }
                            int serverPort = ((IPEndPoint)s.Udp.Client.LocalEndPoint).Port;
                            headers = "Transport: RTP/AVP;unicast;client_port=" + ports[0] + "-" + (ports.Length > 1 ? ports[1] : ports[0]) +
                                ";server_port=" + serverPort + "-" + (serverPort + 1) + "\r\nSession: " + s.Id + ";timeout=60\r\n";
                            break;
                        case "PLAY":
                        case "TEARDOWN":
                            if (s == null)
                            {
                                status = "454 Session Not Found";
                                break;
                            }
                            headers = "Session: " + s.Id + "\r\n";
                            if (req[0].ToUpperInvariant() == "TEARDOWN")
                            {
                                lock (rtspSessions)
                                {
                                    rtspSessions.Remove(s.Id);
                                    RtspSessions.Remove(s.Id);
                                }
                                s.Playing = false;
                                s.Udp.Close();
                            }
                            else if (!s.Playing)
                            {
                                s.Playing = true;
                                RtspSession playing = s;
                                RtspClip played = Clip(cam);
                                new Thread(() => SendRtp(playing, played)) { IsBackground = true, Name = "NvrStandIn RTP" }.Start();
                                headers += "Range: npt=0.000-\r\n";
                            }
                            break;
                        default:
                            status = "405 Method Not Allowed";
                            break;
                    }
                    byte[] reply = Encoding.ASCII.GetBytes("RTSP/1.0 " + status + "\r\nCSeq: " + (h.ContainsKey("CSeq") ? h["CSeq"] : "0") +
                        "\r\n" + headers + (body.Length > 0 ? "Content-Length: " + body.Length + "\r\n" : "") + "\r\n" + body);
                    ns.Write(reply, 0, reply.Length);
                }
            }
            catch (Exception) { }
            finally
            {
                lock (rtspListeners) rtspClients.Remove(c);
                c.Close();
            }
        }

        /// <summary>Sends the clip's pictures in a loop at its frame rate, 90 kHz timestamps, marker on a picture's last packet.</summary>
        private static void SendRtp(RtspSession s, RtspClip clip)
        {
            Stopwatch sw = Stopwatch.StartNew();
            ushort seq = 0;
            byte[] ssrc = BitConverter.GetBytes(s.Id.GetHashCode());
            for (long n = 0; s.Playing; n++)
            {
                byte[] f = clip.Frames[(int)(n % clip.Frames.Count)];
                uint ts = (uint)(n * 90000 / clip.Fps);
                for (int off = 0; off < f.Length; off += 1400)
                {
                    int len = Math.Min(1400, f.Length - off);
                    byte[] p = new byte[12 + len];
                    p[0] = 0x80;
                    p[1] = (byte)(96 | (off + len == f.Length ? 0x80 : 0));
                    p[2] = (byte)(seq >> 8);
                    p[3] = (byte)seq++;
                    p[4] = (byte)(ts >> 24); p[5] = (byte)(ts >> 16); p[6] = (byte)(ts >> 8); p[7] = (byte)ts;
                    Buffer.BlockCopy(ssrc, 0, p, 8, 4);
                    Buffer.BlockCopy(f, off, p, 12, len);
                    try { s.Udp.Send(p, p.Length, s.Client); }
                    catch (SocketException) { }
                    catch (ObjectDisposedException) { return; }
                }
                long wait = (n + 1) * 1000 / clip.Fps - sw.ElapsedMilliseconds;
                if (wait > 0) Thread.Sleep((int)wait);
            }
        }

        /// <summary>The camera's clip: 10 s of ffmpeg's test pattern in MPEG-4 part 2, one key frame a second,
        /// split at the picture start codes (00 00 01 B6, with the headers before it).</summary>
        private static RtspClip Clip(NvrCamera cam)
        {
            // The clip is cached by size and frame rate alone, so all cameras with the same size
            // and rate stream the same looping ten-second ffmpeg test pattern. Neither the frames
            // NvrCamera draws nor its MotionSpans reach this stream, whereas the NVR's live stream
            // carries each camera's own picture.
            string key = cam.Width + "x" + cam.Height + "@" + cam.FrameRate;
            lock (rtspClips)
            {
                RtspClip clip;
                if (rtspClips.TryGetValue(key, out clip)) return clip;
                byte[] es;
                using (Process p = Process.Start(new ProcessStartInfo("ffmpeg", "-nostdin -v error -f lavfi -i testsrc=size=" + cam.Width + "x" +
                    cam.Height + ":rate=" + cam.FrameRate + ":duration=10 -c:v mpeg4 -g " + cam.FrameRate + " -bf 0 -q:v 5 -f m4v pipe:1")
                    { UseShellExecute = false, RedirectStandardOutput = true }))
                using (MemoryStream ms = new MemoryStream())
                {
                    p.StandardOutput.BaseStream.CopyTo(ms);
                    p.WaitForExit();
                    es = ms.ToArray();
                }
                clip = new RtspClip { Fps = cam.FrameRate };
                int start = 0;
                bool picture = false;
                for (int i = 0; i + 3 < es.Length; i++)
                {
                    if (es[i] != 0 || es[i + 1] != 0 || es[i + 2] != 1) continue;
                    if (picture)
                    {
                        clip.Frames.Add(Slice(es, start, i));
                        start = i;
                        picture = false;
                    }
                    if (es[i + 3] == 0xB6) picture = true;
                    if (clip.Config == null && (es[i + 3] == 0xB6 || es[i + 3] == 0xB3)) clip.Config = Slice(es, 0, i);
                }
                if (picture) clip.Frames.Add(Slice(es, start, es.Length));
                rtspClips[key] = clip;
                return clip;
            }
        }

        private static byte[] Slice(byte[] a, int from, int to)
        {
            byte[] b = new byte[to - from];
            Buffer.BlockCopy(a, from, b, 0, b.Length);
            return b;
        }
    }
}
