using System;
using System.IO;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;
using View = PelneMex.VideoControls.BelmeTra;

namespace Examples
{
    /// <summary>Examples.exe BelmeTra [mpeg | acc | nvr | file clip.mp4 | digital]: 003's camera view against a stand-in NVR
    /// started here on 127.0.0.1:80 (BelmeTra takes the NVR as a plain address and probes RTSP port 5554 + camera on it).
    /// mpeg / acc: camera 1 live through ADMpegVideo or the ACC live-video control (the NVR goes down after 15 s and
    /// the ACC control retries); nvr: the recording of three minutes ago; file: a local MPEG-4 clip; digital: live with
    /// digital PTZ and presets kept in the XML store. Keys: arrows and +/- move the camera (optical), F2 panic,
    /// F3 set preset 1, F4 go to preset 1, space pause, P play at 2x, R play reverse, F5 print the frame to a file;
    /// the toolbar buttons, the status line and the camera's position are echoed on the console.</summary>
    public static class BelmeTra
    {
        public static void Run(string[] args)
        {
            string mode = args.Length > 0 ? args[0] : "mpeg";
            using (NvrServer nvr = new NvrServer(80, "admin", "admin").Start())
            {
                NvrCamera cam = nvr.Camera(1);
                cam.Ptz = true;
                if (mode == "acc") cam.Codec = "acc";
                var codec = mode == "acc" ? CommonLib.VideoCodec.ACC : CommonLib.VideoCodec.MPEG;
                var playerMode = mode == "nvr" ? CommonLib.PlayerMode.RecVideo : mode == "file" ? CommonLib.PlayerMode.FromFile : CommonLib.PlayerMode.Live;
                Form form = new Form { Text = "BelmeTra " + mode, ClientSize = new System.Drawing.Size(428, 320), KeyPreview = true };
                View view = new View { Dock = DockStyle.Fill };
                form.Controls.Add(view);
                view.ButtonMouseDown += (s, b, e) => Console.WriteLine("button: " + b);
                view.FinDisplayingSec += (s, t) => Console.WriteLine("second shown: " + t.ToString("HH:mm:ss"));
                Control status = view.Controls["mLblStatus"];
                string shown = null;
                Timer echo = new Timer { Interval = 250, Enabled = true };
                echo.Tick += (s, e) =>
                {
                    string now = (status.Visible ? status.Text : "") + " | camera at pan " + cam.Pan + ", tilt " + cam.Tilt + ", zoom " + cam.Zoom;
                    if (now != shown) Console.WriteLine("status: " + (shown = now));
                };
                form.Shown += (s, e) =>
                {
                    view.init("127.0.0.1", 1, cam.Name, "", nvr.User, nvr.Password, 10,
                        mode == "digital" ? CommonLib.EPtzType.Digital : CommonLib.EPtzType.Optical, false, 0, false, codec, playerMode, "NVR");
                    view.RaiseEventForEverySecond = true;
                    if (mode == "nvr")
                    {
                        DateTime minute = nvr.Now.AddMinutes(-3);
                        DateTime start = new DateTime(minute.Year, minute.Month, minute.Day, minute.Hour, minute.Minute, 0);
                        view.setSearchParams(start, start.AddMinutes(1), Path.GetTempPath());
                    }
                    else if (mode == "file")
                        view.openFile(args[1]);
                    view.playVideo(playerMode);
                    if (mode == "acc")
                    {
                        Timer down = new Timer { Interval = 15000, Enabled = true };
                        down.Tick += (s2, e2) => { down.Stop(); Console.WriteLine("NVR goes away"); nvr.Stop(); };
                    }
                };
                form.KeyDown += (s, e) =>
                {
                    switch (e.KeyCode)
                    {
                        case Keys.F2: PressPanic(view); break;
                        case Keys.F3: view.setPreset(1); Console.WriteLine("preset 1 set"); break;
                        case Keys.F4: view.goToPreset(1); Console.WriteLine("preset 1"); break;
                        case Keys.Space: view.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal); break;
                        case Keys.P: view.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.Speed2x); break;
                        case Keys.R: view.issuePlaybackCommand(CommonLib.PlaybackCmd.PlayReverse, CommonLib.PlaybackSpeed.SpeedNormal); break;
                        case Keys.F5:
                            System.Drawing.Bitmap frame = view.getCurrentDispFrame(DateTime.Now);
                            string file = Path.Combine(Path.GetTempPath(), "BelmeTra-frame.png");
                            if (frame != null) frame.Save(file);
                            Console.WriteLine(frame != null ? "frame saved to " + file : "no frame yet");
                            break;
                    }
                };
                form.FormClosing += (s, e) => view.stopVideo();
                Application.Run(form);
            }
        }

        /// <summary>The panic button's press, as the mouse gives it.</summary>
        private static void PressPanic(View view)
        {
            Control panic = view.Controls["panelPTZRecControls"].Controls["btnPanic"];
            typeof(Control).GetMethod("OnMouseDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(panic, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0) });
            Console.WriteLine("panic sent");
        }
    }
}
