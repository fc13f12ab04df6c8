/*
 * Runs a video player control in a window against an NvrServer on free ports, with the first
 * argument choosing both the PlayerMode passed to init and how playback starts once the form is
 * shown. The source is a live RTSP URL fetched through VZCGIControl, a one-minute recording
 * window, one file, or a playlist built from the remaining arguments. Player events and a polled
 * status label go to the console, and key presses on the form set player properties. The player is
 * stopped when the form closes, and the server is disposed when Application.Run returns.
 */
using System;
using System.IO;
using System.Windows.Forms;
using JaldeVan;
using Mivibex.VxPlayListLib;
using NvrStandIn;
using PelneMex;
using PelneMex.VideoControls;
using Player = PelneMex.VideoControls.ADMpegVideo;

namespace Examples
{
    /// <summary>Examples.exe ADMpegVideo [live [cam] | outage [cam] | nvr [cam] | file clip.mp4 | playlist clip.mp4...]:
    /// 002's MPEG-4 camera player against a stand-in NVR started here. live: the camera's RTSP stream (the URL from
    /// getLiveViewRTSP_URL); outage: the same, and the NVR goes away after 8 s and comes back 12 s later, the player
    /// reconnects; nvr: the recording of the minute before last, downloaded from the NVR and played; file and
    /// playlist: local MPEG-4 clips named as the NVR names them (cam-yyyy-MM-dd-HH_mm_ss.mp4). Keys: space pause,
    /// R reverse, F forward, 1-5 speed, N next frame, S next second, T theme, A alert text, P print frame to a file,
    /// E fisheye mode (FishEyeCam 0, 1, 2, as the tool bar's fisheye button).</summary>
    public static class ADMpegVideo
    {
        public static void Run(string[] args)
        {
            string mode = args.Length > 0 ? args[0] : "live";
            // The camera index is read from the second argument only in the live, outage and nvr
            // modes, because for file and playlist args[1] is a path; those modes use camera 1.
            int cam = args.Length > 1 && mode != "file" && mode != "playlist" ? int.Parse(args[1]) : 1;
            using (NvrServer nvr = new NvrServer(NvrServer.FreePort(), "admin", "admin") { RtspBasePort = NvrServer.FreePort() }.Start())
            {
                Form form = new Form { Text = "ADMpegVideo " + mode, ClientSize = new System.Drawing.Size(400, 320), KeyPreview = true };
                Player player = new Player { Dock = DockStyle.Fill };
                form.Controls.Add(player);
                // outage is treated as live everywhere (same PlayerMode, hidden playback controls,
                // RTSP start); only the timers in Shown differ.
                bool live = mode == "live" || mode == "outage";
                // The mode chain maps live and outage to Live, nvr to RecVideo, file to FromFile,
                // and any other word to FromPlaylist, matching the final else branch in Shown.
                player.init(nvr.Address, cam, nvr.Camera(cam).Name, "", nvr.User, nvr.Password, false, false,
                    live ? CommonLib.PlayerMode.Live : mode == "nvr" ? CommonLib.PlayerMode.RecVideo : mode == "file" ? CommonLib.PlayerMode.FromFile : CommonLib.PlayerMode.FromPlaylist,
                    CommonLib.EPtzType.Digital);
                player.showButtons(true, false, true, true, true, true, true);
                player.SHOWPBCTRLS = !live;
                player.FinDisplayingSec += (s, t) => Console.WriteLine("second shown: " + t.ToString("HH:mm:ss"));
                player.OnSetStatusMsg += (s, e) => Console.WriteLine("status message event");
                player.OnStopVideoDuringReconnect += (s, e) => Console.WriteLine("stop during reconnect: " + ((EventArgsNVRReconnect)e).Status);
                player.Button_MouseDown += (s, b, e) => Console.WriteLine("button: " + b);
                player.DigitalPTZChanged += p => Console.WriteLine("digital PTZ: zoom " + p.mfDigPreDZoomValue);
                player.setRaiseEventForEverySecond(true);
                // The player's status line (mLblStatus) is echoed on the console when it changes.
                Control status = player.Controls["mLblStatus"];
                // shownStatus starts as null, so the first tick prints even an empty status, since
                // "" differs from null.
                string shownStatus = null;
                Timer echo = new Timer { Interval = 250, Enabled = true };
                echo.Tick += (s, e) =>
                {
                    // A hidden label counts as empty text, so hiding it prints one empty status
                    // line.
                    string now = status.Visible ? status.Text : "";
                    if (now != shownStatus) Console.WriteLine("status: " + (shownStatus = now));
                };
                form.Shown += (s, e) =>
                {
                    if (live)
                    {
                        string url = new VZCGIControl(nvr.Address) { USERNAME = nvr.User, PASSWORD = nvr.Password }.getLiveViewRTSP_URL(cam);
                        // The URL is cut at the first "rtsp:", dropping any text before it in the
                        // returned string.
                        url = url.Substring(url.IndexOf("rtsp:"));
                        Console.WriteLine("live: " + url);
                        player.playLiveVideo(url);
                        if (mode == "outage")
                        {
                            // down fires once, 8 s after the form is shown, and then starts up,
                            // which fires once 12 s later; each stops itself on its first tick, so
                            // the outage happens a single time. Shown at t=0, the server stops at
                            // t=8 s and restarts at t=20 s.
                            Timer down = new Timer { Interval = 8000, Enabled = true }, up = new Timer { Interval = 12000 };
                            down.Tick += (s2, e2) => { down.Stop(); Console.WriteLine("NVR goes away"); nvr.Stop(); up.Start(); };
                            up.Tick += (s2, e2) => { up.Stop(); Console.WriteLine("NVR comes back"); nvr.Start(); };
                        }
                    }
                    else if (mode == "nvr")
                    {
                        // The window starts at the whole minute two minutes before the server's
                        // clock, for example 10:05:37 gives 10:03:00 to 10:04:00; rebuilding the
                        // DateTime clears the seconds and milliseconds.
                        DateTime start = nvr.Now.AddMinutes(-2);
                        start = new DateTime(start.Year, start.Month, start.Day, start.Hour, start.Minute, 0);
                        // The download folder has a fixed name and is created if missing, so
                        // repeated runs reuse it.
                        string dest = Path.Combine(Path.GetTempPath(), "ADMpegVideo-example");
                        Directory.CreateDirectory(dest);
                        player.showVideo(CommonLib.PlayerMode.RecVideo, "", null, start, start.AddMinutes(1), dest, "NVR");
                    }
                    else if (mode == "file")
                        player.showVideo(CommonLib.PlayerMode.FromFile, args[1], null, DateTime.Now, DateTime.Now, "", "");
                    else
                    {
                        VxPlayList list = new VxPlayList();
                        // Every argument after the mode becomes one track, with its path passed as
                        // both of SetParams' first two parameters; with no paths the list stays
                        // empty.
                        for (int i = 1; i < args.Length; i++)
                        {
                            VxPlayListItem item = new VxPlayListItem();
                            item.SetParams(args[i], args[i], "");
                            list.AddTrack(item);
                        }
                        player.showVideo(CommonLib.PlayerMode.FromPlaylist, "", list, DateTime.MinValue, DateTime.MaxValue, "", "");
                    }
                };
                form.KeyDown += (s, e) =>
                {
                    switch (e.KeyCode)
                    {
                        case Keys.Space: player.PAUSE = !player.PAUSE; break;
                        case Keys.R: player.FORWARD = false; break;
                        case Keys.F: player.FORWARD = true; break;
                        case Keys.N: player.ShowNextFrame = true; break;
                        case Keys.S: player.ShowNextSecond = true; break;
                        // THEME toggles 1 to 2 and 2 to 1; any other starting value becomes 1.
                        case Keys.T: player.THEME = (short)(player.THEME == 1 ? 2 : 1); break;
                        case Keys.A: player.setAlertText("ALERT camera " + cam); player.setAlertTextVisible(true); break;
                        // FishEyeCam cycles 0, 1, 2, 0; the modulo keeps any non-negative value in
                        // that range.
                        case Keys.E: player.FishEyeCam = (player.FishEyeCam + 1) % 3; Console.WriteLine("FishEyeCam " + player.FishEyeCam); break;
                        case Keys.P:
                            // getCurrentDispFrame fills shown through ref, and MinValue is only
                            // its starting value. Each save overwrites the same temp file, and
                            // nothing is written while there is no frame.
                            DateTime shown = DateTime.MinValue;
                            System.Drawing.Bitmap frame = player.getCurrentDispFrame(ref shown);
                            string file = Path.Combine(Path.GetTempPath(), "ADMpegVideo-frame.png");
                            if (frame != null) frame.Save(file);
                            Console.WriteLine(frame != null ? "frame of " + shown + " saved to " + file : "no frame yet");
                            break;
                        default:
                            // Subtracting Keys.D1 maps keys 1 to 5 onto speeds 0 to 4, so pressing
                            // 3 sets CURRSPEED to 2.
                            if (e.KeyCode >= Keys.D1 && e.KeyCode <= Keys.D5) player.CURRSPEED = e.KeyCode - Keys.D1;
                            break;
                    }
                };
                // Playback stops while the player is still on the form, before the using block
                // disposes the server.
                form.FormClosing += (s, e) => player.stopVideo();
                Application.Run(form);
            }
        }
    }
}
