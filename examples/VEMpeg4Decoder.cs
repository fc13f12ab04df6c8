/*
 * Plays camera 3's live RTSP stream from a local NvrServer in one VEMpeg4DecoderCtrl by filling
 * its URL box and clicking its Play button once the form is shown. Given a clip path, a second
 * control decodes a range of that clip, and a 40 ms timer pulls its frames into a PictureBox. Both
 * controls stop decoding on FormClosing. The server is disposed by the using block only after
 * Application.Run returns.
 */
using System;
using System.Drawing;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex.VideoControls;

namespace Examples
{
    /// <summary>Examples.exe VEMpeg4Decoder [clip.mp4 [start end]]: 054's decoder control with its own test UI
    /// (Open, Play URL, Pause, Step, speed, D-ON/D-OFF) given the stand-in NVR's live stream of camera 3,
    /// rtsp://127.0.0.1:5557/camera3.sdp, and playing it. With a clip, the seconds start..end of it are decoded
    /// as 002 does it (loadFile, startDecoding with the GOP-aware seek, getCurrentDecodedImg) into the picture
    /// beside it. LOG_DEBUG_INFO comes from Examples.exe.config (appSettings key logDebugInfo).</summary>
    public static class VEMpeg4Decoder
    {
        public static void Run(string[] args)
        {
            // Reads the log flag before either control is created, and the value is printed next.
            VEMpeg4DecoderCtrl.setLogDebugInfo();
            Console.WriteLine("LOG_DEBUG_INFO = " + VEMpeg4DecoderCtrl.LOG_DEBUG_INFO);
            // Binding to port 0 makes the OS pick a free loopback port; the port is read and the
            // listener released so NvrServer can bind it.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            using (NvrServer nvr = new NvrServer(port, "admin", "admin").Start())
            {
                // Camera 3's RTSP port is RtspBasePort plus the camera index.
                string url = "rtsp://127.0.0.1:" + (nvr.RtspBasePort + 3) + "/camera3.sdp";
                Form form = new Form { Text = "VEMpeg4DecoderCtrl", ClientSize = new Size(620, 300) };
                VEMpeg4DecoderCtrl live = new VEMpeg4DecoderCtrl();
                form.Controls.Add(live);
                live.init(true, @"HKEY_CURRENT_USER\Software\Examples\VEMpeg4Decoder");
                // Controls are found by name, so the URL is in the box before Play is clicked in
                // Shown.
                live.Controls["txtBoxLiveURL"].Text = url;
                form.Shown += (s, e) => ((Button)live.Controls["btnPlay"]).PerformClick();
                form.FormClosing += (s, e) => live.stopDecoding();
                Console.WriteLine("live: " + url);

                if (args.Length > 0)
                {
                    VEMpeg4DecoderCtrl file = new VEMpeg4DecoderCtrl();
                    file.init(false, @"HKEY_CURRENT_USER\Software\Examples\VEMpeg4Decoder");
                    PictureBox picture = new PictureBox { Location = new Point(430, 0), Size = new Size(160, 120) };
                    Label figures = new Label { Location = new Point(430, 125), Size = new Size(190, 100) };
                    form.Controls.Add(picture);
                    form.Controls.Add(figures);
                    // The PictureBox's 160x120 size is passed along with the path.
                    bool loaded = file.loadFile(args[0], picture.Width, picture.Height);
                    Console.WriteLine(args[0] + ": loaded " + loaded + ", " + file.TotalFrames + " frames, " +
                        file.FileFrameRate + " fps, " + file.TotalSeconds + " s");
                    // start and end come from the arguments only when both are given; otherwise
                    // decoding runs from 0 to TotalSeconds truncated, so a 12.8 s clip gives
                    // 0..12.
                    int start = args.Length > 2 ? int.Parse(args[1]) : 0, end = args.Length > 2 ? int.Parse(args[2]) : (int)file.TotalSeconds;
                    Console.WriteLine("decoding " + start + ".." + end + " s: " + file.startDecoding(start, end, false));
                    // 40 ms means 25 polls a second, and each tick takes at most one frame.
                    Timer timer = new Timer { Interval = 40, Enabled = true };
                    timer.Tick += (s, e) =>
                    {
                        // When no frame is ready the tick does nothing.
                        VideoFrame frame = file.getCurrentDecodedImg();
                        if (frame != null)
                        {
                            // The old image is kept so it can be disposed only after the
                            // PictureBox holds the new copy.
                            Image old = picture.Image;
                            // A copy: Mono's PictureBox shows a cloned decoder bitmap blank.
                            picture.Image = new Bitmap(frame.FrameBmp);
                            // The decoder's bitmap is disposed once copied; the copy belongs to
                            // the PictureBox until the next tick replaces it.
                            frame.FrameBmp.Dispose();
                            if (old != null) old.Dispose();
                            figures.Text = "frame " + frame.FrameNum + " at " + frame.FrameTimeStamp + " s (" + frame.PictType + ")\nqueue " +
                                file.QueueSize + ", decoded " + file.DecodedFrameCtr + ", done " + file.DecodingDone + "\nGOP measured " + file.GOPSizeComputed;
                        }
                    };
                    form.FormClosing += (s, e) => file.stopDecoding();
                }
                // Run is inside the using block so the server keeps serving until the form closes.
                Application.Run(form);
            }
        }
    }
}
