using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe PelreTec [camIndex] [secondsAgo] [play|sync|ipp|fisheye1|fisheye2] [nvrAddress user password]:
    /// recorded playback of one camera (of the stand-in NVR started here when no address is given) from secondsAgo (default 60) for 30
    /// seconds, then PbThread_End stops it. The control's tool bar (shown when the mouse is over it) has search,
    /// play, pause, stop, reverse, forward and speed; the buttons below step a frame, toggle the live thumbnail,
    /// the alert text and the theme, zoom in digitally and save the frame on view (getCurrentDispFrame) to a PNG
    /// file. "sync" plays in synchronised mode, the example answering each FinDisplayingSec with CANDISPSEC; "ipp" decodes
    /// through the accelerated JPEG decoder (init's useIpp); "fisheye1"/"fisheye2" set FishEyeCam (horizontal/dome), whose
    /// frames go through the dewarping engine (both stand-ins in stubs/NativeDlls). The fisheye library is loaded as 039
    /// loads it, so the control's fisheye button switches the mode.</summary>
    public static class PelreTec
    {
        public static void Run(string[] args)
        {
            int cam = args.Length > 0 ? int.Parse(args[0]) : 0;
            int ago = args.Length > 1 ? int.Parse(args[1]) : 60;
            string mode = args.Length > 2 ? args[2] : "play";
            bool sync = mode == "sync";
            int fishEye = mode.StartsWith("fisheye") ? int.Parse(mode.Substring(7)) : 0;
            NvrServer nvr = args.Length > 3 ? null : new NvrServer(NvrServer.FreePort(), "admin", "admin").Start();
            string address = nvr != null ? nvr.Address : args[3], user = args.Length > 4 ? args[4] : "admin", password = args.Length > 5 ? args[5] : "admin";

            var form = new Form { Text = "PelreTec - " + address + " camera " + cam, ClientSize = new Size(490, 350) };
            var view = new com.mivibex.Playback.PelreTec { Dock = DockStyle.Fill };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 30 };
            Button step = new Button { Text = "Step" }, live = new Button { Text = "Live" }, alert = new Button { Text = "Alert" },
                theme = new Button { Text = "Theme" }, zoom = new Button { Text = "Zoom" }, print = new Button { Text = "Print" };
            buttons.Controls.AddRange(new Control[] { step, live, alert, theme, zoom, print });
            form.Controls.Add(view);
            form.Controls.Add(buttons);

            step.Click += (s, e) => view.ShowNextFrame = true;
            live.Click += (s, e) => { view.SHOWLIVEVIDEO = true; view.startLiveVideoInThumbnail(); };
            bool alertOn = false;
            alert.Click += (s, e) => view.setAlertTextVisible(alertOn = !alertOn);
            theme.Click += (s, e) => view.THEME = (short)(view.THEME == 1 ? 2 : 1);
            zoom.Click += (s, e) => { view.setPTZCmd(CommonLib.PtzCmd.ZoomIn); view.doPTZOperation(); };
            print.Click += (s, e) =>
            {
                DateTime time = DateTime.MinValue;
                using (Bitmap frame = view.getCurrentDispFrame(ref time))
                {
                    if (frame == null) return;
                    string file = Path.Combine(Path.GetTempPath(), "PelreTec-frame.png");
                    frame.Save(file);
                    Console.WriteLine("frame of " + time + " saved to " + file);
                }
            };
            view.PbThread_End += () => { Console.WriteLine("end time reached"); view.stopPlayback(); };
            view.Button_MouseDown += (s, type, e) => Console.WriteLine("button " + type);
            view.StreamingPbControl_MouseDown += (s, e) => Console.WriteLine("video clicked");
            view.FinDisplayingSec += (s, v) =>
            {
                Console.WriteLine("displayed " + view.CURR_DISP_TIME);
                if (sync) view.CANDISPSEC = true;
            };
            form.Load += (s, e) =>
            {
                view.init(address, cam, "Camera " + (cam + 1), "", user, password, sync, mode == "ipp", false, fishEye, true);
                view.showButtons(true, false, true, true, true, true, true);
                view.setAlertText("MOTION");
                view.setRaiseEventForEverySecond(true);
                DateTime start = DateTime.Now.AddSeconds(-ago);
                if (sync) start = start.AddSeconds(-start.Second);
                view.setEndTime(start.AddSeconds(30));
                view.showVideo(start.Year, start.Month, start.Day, start.Hour, start.Minute, start.Second);
            };
            form.FormClosed += (s, e) => { view.stopPlayback(); if (nvr != null) nvr.Stop(); };
            Application.Run(form);
        }
    }
}
