// AvDn: a stand-in for the thin object wrapper over FFmpeg (libavformat, libavcodec, libswscale) that
// 054's VEMpeg4DecoderCtrl calls. It holds only the members that 054 uses. The real work is handed on
// to Debian's ffprobe (streams, frame count, duration, time base, key frames) and ffmpeg (opening files
// and RTSP streams, RTP over UDP, decoding and the conversion to BGR24, read from its pipe one picture
// at a time, with the picture's PTS and type from its showinfo filter). A "packet" here carries one
// decoded picture of the video stream; seeking restarts ffmpeg at the chosen key frame.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Threading;

namespace AvDn
{
    /// <summary>FFmpeg's numbers for media types (AVMediaType) and pixel formats (AVPixelFormat).</summary>
    public static class Av
    {
        public const int CODEC_TYPE_VIDEO = 0;
        public const int PIX_FMT_BGR24 = 3;
        internal static readonly string[] MediaTypes = { "video", "audio", "data", "subtitle", "attachment" };
        internal static readonly string[] PixFmts = { "yuv420p", "yuyv422", "rgb24", "bgr24", "yuv422p", "yuv444p" };
    }

    public static class AvDnUtils
    {
        /// <summary>FFmpeg since 4.0 registers its formats and codecs itself: nothing is left to do.</summary>
        public static void RegisterAll() { }

        /// <summary>Bytes of one picture (av_image_get_buffer_size); -1 for a format this wrapper does not hold.</summary>
        public static int PictureGetSize(int pixFmt, int width, int height)
        {
            return pixFmt == Av.PIX_FMT_BGR24 ? width * height * 3 : -1;
        }
    }

    public class AvDnStream
    {
        /// <summary>In TimeBase units.</summary>
        public long Duration { get; internal set; }
        public long NumberOfFrames { get; internal set; }
        /// <summary>Seconds per PTS unit.</summary>
        public double TimeBase { get; internal set; }
        internal int CodecType = -1, Width, Height, GopSize;
        internal string Codec, PixFmt;
        internal readonly List<long> KeyPts = new List<long>();
    }

    public class AvDnPacket
    {
        public long PtsVal { get; internal set; }
        public int StreamIndex { get; internal set; } = -1;
        internal byte[] Data;
        internal int PictType;

        public void Free() { Data = null; }
    }

    public class AvDnCodecContext
    {
        private readonly AvDnStream stream;
        private bool open;

        internal AvDnCodecContext(AvDnStream s) { stream = s; }

        public int Width { get { return stream.Width; } }
        public int Height { get { return stream.Height; } }
        /// <summary>
        /// A pixel format outside these six gives -1 here, while FFmpeg has its own number for
        /// every format it knows.
        /// </summary>
        public int PixFmt { get { return Array.IndexOf(Av.PixFmts, stream.PixFmt); } }
        /// <summary>Pictures from one key frame to the next, as the file's key frames stand (0 where unknown).</summary>
        public int GopSize { get { return stream.GopSize; } }

        public int OpenDecoder()
        {
            // No decoder is opened here: this succeeds whenever a codec name was found, while
            // avcodec_open2 fails when FFmpeg has no decoder for the codec.
            open = !string.IsNullOrEmpty(stream.Codec);
            return open ? 0 : -1;
        }

        public int Close()
        {
            if (!open) return -1;
            open = false;
            return 0;
        }

        /// <summary>ffmpeg's decoder starts anew at each seek, so no pictures wait here to be dropped.</summary>
        public void FlushBuffers() { }

        public int DecodeVideo(AvDnFrame frame, AvDnPacket packet, out int finished)
        {
            finished = 0;
            if (!open || packet.Data == null) return -1;
            // The packet already holds a decoded BGR24 picture, so nothing is decoded here, and
            // each packet yields exactly one finished picture with no delay for reordered frames.
            frame.Take(packet.Data, packet.PictType);
            finished = 1;
            return packet.Data.Length;
        }
    }

    public class AvDnFrame
    {
        private IntPtr data;
        private int size;
        private bool owned;

        /// <summary>AVPictureType: 1 I, 2 P, 3 B.</summary>
        public int PictType { get; private set; }

        public IntPtr GetData0() { return data; }

        internal void Take(byte[] bgr, int pictType)
        {
            if (!owned || size != bgr.Length)
            {
                Free();
                data = Marshal.AllocHGlobal(bgr.Length);
                size = bgr.Length;
                owned = true;
            }
            Marshal.Copy(bgr, 0, data, bgr.Length);
            PictType = pictType;
        }

        /// <summary>Points the picture's plane at the caller's buffer (avpicture_fill).</summary>
        public int FillPicStruct(IntPtr buffer, int pixFmt, int width, int height)
        {
            Free();
            data = buffer;
            size = AvDnUtils.PictureGetSize(pixFmt, width, height);
            return size;
        }

        /// <summary>ffmpeg has already converted the decoded picture to BGR24, so it is copied here.</summary>
        public unsafe bool ConvertToBGR(AvDnFrame src, int srcPixFmt, int width, int height)
        {
            // srcPixFmt is ignored: the first width x height x 3 bytes are copied unchanged, while
            // sws_scale would convert from the given source format.
            int n = width * height * 3;
            if (data == IntPtr.Zero || src.data == IntPtr.Zero || size < n || src.size < n) return false;
            Buffer.MemoryCopy((void*)src.data, (void*)data, size, n);
            PictType = src.PictType;
            return true;
        }

        /// <summary>Writes the picture (width x height, BGR24) into a 24-bit bitmap.</summary>
        public unsafe bool SetBitmap(int pixFmt, Bitmap bmp, int width, int height)
        {
            // pixFmt is ignored, and the data is taken as rows of exactly width x 3 bytes with no
            // padding between them.
            if (data == IntPtr.Zero || size < width * height * 3 || bmp.PixelFormat != PixelFormat.Format24bppRgb
                || bmp.Width < width || bmp.Height < height) return false;
            BitmapData bd = bmp.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
            try
            {
                for (int y = 0; y < height; y++)
                    Buffer.MemoryCopy((byte*)data + (long)y * width * 3, (byte*)bd.Scan0 + (long)y * bd.Stride, bd.Stride, width * 3);
            }
            finally
            {
                bmp.UnlockBits(bd);
            }
            return true;
        }

        /// <summary>Scales the picture (width x height) to bmpWidth x bmpHeight in the bitmap.</summary>
        public bool SetBitmap(int width, int height, int pixFmt, Bitmap bmp, int bmpWidth, int bmpHeight)
        {
            using (Bitmap src = new Bitmap(width, height, PixelFormat.Format24bppRgb))
            {
                if (!SetBitmap(pixFmt, src, width, height)) return false;
                using (Graphics g = Graphics.FromImage(bmp))
                    g.DrawImage(src, 0, 0, bmpWidth, bmpHeight);
            }
            return true;
        }

        public void Free()
        {
            if (owned && data != IntPtr.Zero) Marshal.FreeHGlobal(data);
            data = IntPtr.Zero;
            size = 0;
            owned = false;
        }
    }

    public class AvDnFormatContext
    {
        private const int OPEN_TIMEOUT_MS = 10000;
        private static readonly Regex ShowInfo = new Regex(@"\bn:\s*\d+ pts:\s*(-?\d+) .* type:(\S)");
        private static readonly Regex SessionLine = new Regex(@"line='Session:\s*([^;'\s]+)");
        private static readonly Regex ClientPorts = new Regex(@"client_port=(\d+)-(\d+)");
        private static readonly Regex StreamLine = new Regex(@"^\s*Stream #0:(\d+).*?: (\w+): (\w+)");

        private readonly string url;
        private readonly bool live;
        private readonly List<AvDnStream> streams = new List<AvDnStream>();
        private readonly object sync = new object();
        private readonly Queue<long[]> pictures = new Queue<long[]>();
        private Process ffmpeg;
        private Stream output;
        private bool logDone, streamsFound, interruptCB;
        private int interruptState;
        private double seekSeconds;
        private string sessionId;
        private int[] clientPorts;
        private GCHandle handle;

        /// <summary>Opens a file (its streams read by ffprobe) or an RTSP URL (ffmpeg sets up and plays the session).</summary>
        public AvDnFormatContext(string filename)
        {
            url = filename.Trim();
            live = url.StartsWith("rtsp://", StringComparison.OrdinalIgnoreCase);
            // ffmpeg is a native program, out of MONO_IOMAP's reach: a Windows-style relative path is passed with '/'.
            if (!live && url.IndexOf('\\') >= 0 && File.Exists(url.Replace('\\', '/'))) url = url.Replace('\\', '/');
            bool opened;
            if (live)
            {
                Start();
                lock (sync)
                {
                    Stopwatch sw = Stopwatch.StartNew();
                    while (sessionId == null && !logDone && sw.ElapsedMilliseconds < OPEN_TIMEOUT_MS) Monitor.Wait(sync, 200);
                    opened = sessionId != null;
                }
                if (!opened) StopFfmpeg();
            }
            else
            {
                opened = Probe();
            }
            if (opened) handle = GCHandle.Alloc(this);
        }

        public IntPtr GetPtr() { return handle.IsAllocated ? GCHandle.ToIntPtr(handle) : IntPtr.Zero; }

        /// <summary>Non-zero stops a blocked read once the interrupt callback is set (as FFmpeg's interrupt_callback).</summary>
        public int interrupt_state
        {
            get { return interruptState; }
            set
            {
                interruptState = value;
                if (value != 0 && interruptCB) StopFfmpeg();
            }
        }

        public void SetUDPReadInterruptCB() { interruptCB = true; }

        public void FreeUDPReadInterruptCB() { interruptCB = false; }

        private bool Interrupted { get { return interruptCB && interruptState != 0; } }

        /// <summary>The session id that the RTSP server gave ffmpeg's SETUP.</summary>
        public string FindRTSPSessionId() { lock (sync) return sessionId; }

        /// <summary>The RTP and RTCP client ports of that SETUP.</summary>
        public int[] FindRTPClientPorts() { lock (sync) return clientPorts ?? new int[0]; }

        public int FindStreamInfo()
        {
            lock (sync)
            {
                Stopwatch sw = Stopwatch.StartNew();
                while (live && !streamsFound && !logDone && !Interrupted && sw.ElapsedMilliseconds < OPEN_TIMEOUT_MS)
                    Monitor.Wait(sync, 200);
                return streams.Count > 0 && !Interrupted ? 0 : -1;
            }
        }

        public int getNbStreams() { lock (sync) return streams.Count; }

        public int GetCodecTypeForStream(int i) { return streams[i].CodecType; }

        public AvDnCodecContext GetCodecContextForStream(int i) { return new AvDnCodecContext(streams[i]); }

        public AvDnStream GetStream(int i) { return streams[i]; }

        /// <summary>The next picture of the video stream; negative at the end, on an error or when interrupted.</summary>
        public int ReadFrame(AvDnPacket packet)
        {
            if (Interrupted) return -1;
            if (ffmpeg == null && !live) Start();
            int video = streams.FindIndex(s => s.CodecType == Av.CODEC_TYPE_VIDEO);
            Stream o = output;
            if (ffmpeg == null || video < 0 || o == null) return -1;
            byte[] buf = new byte[streams[video].Width * streams[video].Height * 3];
            for (int got = 0, n; got < buf.Length; got += n)
            {
                try { n = o.Read(buf, got, buf.Length - got); }
                catch (Exception) { n = 0; }
                if (n <= 0) return -1;
            }
            long[] picture;
            lock (sync)
            {
                while (pictures.Count == 0)
                    if (logDone || !Monitor.Wait(sync, 5000)) return -1;
                picture = pictures.Dequeue();
            }
            packet.Data = buf;
            packet.PtsVal = picture[0];
            packet.PictType = (int)picture[1];
            packet.StreamIndex = video;
            return 0;
        }

        /// <summary>Seeks to a key frame near the given second: with AVSEEK_FLAG_BACKWARD (bit 1 of the flag)
        /// the last one at or before it, otherwise the first one at or after it.</summary>
        public int SeekFrame(int second, int flag, int streamIdx)
        {
            // Live input cannot seek here. For a file, only the start point for ffmpeg changes:
            // the next ReadFrame starts a new ffmpeg at the chosen key frame. The time is in whole
            // seconds, not in stream time-base units as in av_seek_frame.
            if (live || streamIdx < 0 || streamIdx >= streams.Count) return -1;
            AvDnStream s = streams[streamIdx];
            long target = (long)Math.Round(second / s.TimeBase), key = -1;
            foreach (long k in s.KeyPts)
            {
                if ((flag & 1) != 0 && k <= target) key = k;
                else if ((flag & 1) == 0 && k >= target) { key = k; break; }
            }
            if (key < 0) return -1;
            StopFfmpeg();
            seekSeconds = Math.Ceiling(key * s.TimeBase * 1e6) / 1e6;
            return 0;
        }

        public void CloseInputFile()
        {
            StopFfmpeg();
            if (handle.IsAllocated) handle.Free();
        }

        private bool Probe()
        {
            string text;
            try
            {
                using (Process p = Process.Start(new ProcessStartInfo("ffprobe", "-v error -show_entries " +
                    "stream=index,codec_type,codec_name,width,height,pix_fmt,time_base,duration_ts,nb_frames:packet=stream_index,pts,flags" +
                    " -of compact " + Quote(url)) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }))
                {
                    p.ErrorDataReceived += (o, e) => { };
                    p.BeginErrorReadLine();
                    text = p.StandardOutput.ReadToEnd();
                    p.WaitForExit();
                    if (p.ExitCode != 0) return false;
                }
            }
            catch (System.ComponentModel.Win32Exception)
            {
                return false;
            }
            List<long[]> packets = new List<long[]>();
            foreach (string line in text.Split('\n'))
            {
                Dictionary<string, string> f = new Dictionary<string, string>();
                foreach (string kv in line.Trim().Split('|'))
                {
                    int eq = kv.IndexOf('=');
                    if (eq > 0) f[kv.Substring(0, eq)] = kv.Substring(eq + 1);
                }
                if (line.StartsWith("stream|"))
                {
                    string[] tb = f["time_base"].Split('/');
                    streams.Add(new AvDnStream
                    {
                        CodecType = Array.IndexOf(Av.MediaTypes, f["codec_type"]),
                        Codec = f["codec_name"],
                        Width = (int)Int(f, "width"),
                        Height = (int)Int(f, "height"),
                        PixFmt = f.ContainsKey("pix_fmt") ? f["pix_fmt"] : null,
                        TimeBase = double.Parse(tb[0], CultureInfo.InvariantCulture) / double.Parse(tb[1], CultureInfo.InvariantCulture),
                        Duration = Int(f, "duration_ts"),
                        NumberOfFrames = Int(f, "nb_frames")
                    });
                }
                else if (line.StartsWith("packet|") && f["pts"] != "N/A")
                {
                    packets.Add(new long[] { Int(f, "stream_index"), Int(f, "pts"), f["flags"].StartsWith("K") ? 1 : 0 });
                }
            }
            for (int i = 0; i < streams.Count; i++)
            {
                List<long[]> mine = packets.FindAll(p => p[0] == i);
                List<int> keys = new List<int>();
                for (int j = 0; j < mine.Count; j++)
                    if (mine[j][2] == 1) { keys.Add(j); streams[i].KeyPts.Add(mine[j][1]); }
                streams[i].KeyPts.Sort();
                if (keys.Count > 1) streams[i].GopSize = keys[1] - keys[0];
                if (streams[i].NumberOfFrames == 0) streams[i].NumberOfFrames = mine.Count;
            }
            return streams.Count > 0;
        }

        private static long Int(Dictionary<string, string> f, string key)
        {
            long v;
            return f.ContainsKey(key) && long.TryParse(f[key], out v) ? v : 0;
        }

        private static string Quote(string s) { return "\"" + s.Replace("\"", "\\\"") + "\""; }

        /// <summary>Starts ffmpeg decoding the input to BGR24 pictures on its output, from the last seek.</summary>
        private void Start()
        {
            string input = live
                ? "-v trace -rtsp_transport udp -i " + Quote(url) + " -an -sn -dn"
                : "-v info" + (seekSeconds > 0 ? " -ss " + seekSeconds.ToString("R", CultureInfo.InvariantCulture) + " -noaccurate_seek -copyts" : "")
                  + " -i " + Quote(url) + " -map 0:" + streams.FindIndex(s => s.CodecType == Av.CODEC_TYPE_VIDEO);
            Process p = new Process
            {
                StartInfo = new ProcessStartInfo("ffmpeg", "-nostdin -hide_banner -nostats " + input +
                    " -vf showinfo -fps_mode passthrough -f rawvideo -pix_fmt bgr24 pipe:1")
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }
            };
            p.Start();
            lock (sync)
            {
                ffmpeg = p;
                output = p.StandardOutput.BaseStream;
                pictures.Clear();
                logDone = false;
            }
            new Thread(() => ReadLog(p)) { IsBackground = true, Name = "AvDn ffmpeg log" }.Start();
        }

        /// <summary>Reads ffmpeg's log: each picture's PTS and type, and for RTSP the session, ports and streams.</summary>
        private void ReadLog(Process p)
        {
            string line;
            try
            {
                while ((line = p.StandardError.ReadLine()) != null)
                {
                    lock (sync)
                    {
                        if (p != ffmpeg) continue;
                        Match m = ShowInfo.Match(line);
                        if (m.Success)
                        {
                            pictures.Enqueue(new long[] { long.Parse(m.Groups[1].Value), "?IPBSipb".IndexOf(m.Groups[2].Value[0]) });
                        }
                        else if (live)
                        {
                            ReadRtspLog(line);
                        }
                        Monitor.PulseAll(sync);
                    }
                }
            }
            catch (Exception) { }
            lock (sync)
            {
                if (p == ffmpeg) logDone = true;
                Monitor.PulseAll(sync);
            }
        }

        private void ReadRtspLog(string line)
        {
            Match m;
            if (sessionId == null && (m = SessionLine.Match(line)).Success) sessionId = m.Groups[1].Value;
            if (clientPorts == null && (m = ClientPorts.Match(line)).Success)
                clientPorts = new int[] { int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value) };
            if (line.StartsWith("Output #") || line.StartsWith("Stream mapping:")) streamsFound = true;
            if (streamsFound || !(m = StreamLine.Match(line)).Success) return;
            AvDnStream s = new AvDnStream { CodecType = Array.IndexOf(Av.MediaTypes, m.Groups[2].Value.ToLower()), Codec = m.Groups[3].Value, TimeBase = 1.0 / 90000 };
            Match size = Regex.Match(line, @", (\d{2,5})x(\d{2,5})");
            if (size.Success)
            {
                s.Width = int.Parse(size.Groups[1].Value);
                s.Height = int.Parse(size.Groups[2].Value);
            }
            Match fmt = Regex.Match(line, @"\b(" + string.Join("|", Av.PixFmts) + @")\b");
            if (fmt.Success) s.PixFmt = fmt.Groups[1].Value;
            streams.Add(s);
        }

        private void StopFfmpeg()
        {
            Process p;
            lock (sync)
            {
                p = ffmpeg;
                ffmpeg = null;
                output = null;
                Monitor.PulseAll(sync);
            }
            if (p == null) return;
            try { if (!p.HasExited) p.Kill(); } catch (Exception) { }
        }
    }
}
