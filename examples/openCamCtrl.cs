using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe openCamCtrl [MJPEG|MPEG|ACC] [camIndex [address user password]]: 024's camera tile for one
    /// camera of the stand-in NVR started here (or of the given NVR), set up as a host does it (init, playVideo): live
    /// video. For MPEG and ACC the NVR runs on 127.0.0.1:80 (003 BelmeTra takes a plain address and probes RTSP port
    /// 5554 + camera on it). "Recorded" plays the last minute (setSearchParams, playVideo; MPEG/ACC clips are
    /// downloaded to the temp folder), "Live" goes back to live video (switchToLive). The other buttons: playback
    /// commands, the NVR clock and status bar, recording and lock status, an alert (right-click its icon to play its
    /// video or acknowledge it), PTZ, print, the "not logged in" picture in the browser viewer, and the browser viewer
    /// (the NVR's live page).</summary>
    public static class openCamCtrl
    {
        public static void Run(string[] args)
        {
            var codec = args.Length > 0 ? (CommonLib.VideoCodec)Enum.Parse(typeof(CommonLib.VideoCodec), args[0], true) : CommonLib.VideoCodec.MJPEG;
            int cam = args.Length > 1 ? int.Parse(args[1]) : 0;
            bool plain = codec != CommonLib.VideoCodec.MJPEG;
            NvrServer nvr = args.Length > 2 ? null : new NvrServer(plain ? 80 : NvrServer.FreePort(), "admin", "admin").Start();
            if (nvr != null && codec == CommonLib.VideoCodec.ACC) nvr.Camera(cam).Codec = "acc";
            if (codec == CommonLib.VideoCodec.ACC) ComStandIns.ComServers.Register();   // 023's ACC player reads clips through them
            string address = nvr != null ? (plain ? "127.0.0.1" : nvr.Address) : args[2], user = args.Length > 3 ? args[3] : "admin", password = args.Length > 4 ? args[4] : "admin";
            CommonLib.Encrypted(false);

            var form = new Form { Text = "openCamCtrl - " + address + " camera " + cam, ClientSize = new Size(560, 400) };
            var tile = new global::openCamCtrl.openCameraCtrl { Dock = DockStyle.Fill };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 92 };
            form.Controls.Add(tile);
            form.Controls.Add(buttons);
            Action<string, Action> add = (text, click) =>
            {
                var b = new Button { Text = text, AutoSize = true };
                b.Click += (s, e) => click();
                buttons.Controls.Add(b);
            };
            add("Recorded", () =>
            {
                DateTime start = DateTime.Now.AddMinutes(-1);
                tile.CurrPlayerMode = CommonLib.PlayerMode.RecVideo;
                tile.setViewerType((short)(codec == CommonLib.VideoCodec.MJPEG ? 3 : 4));
                tile.setSearchParams(start, start.AddSeconds(50), Path.GetTempPath());
                tile.playVideo();
            });
            add("Live", () => tile.switchToLive());
            add("Pause", () => tile.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal));
            add("Play", () => tile.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.SpeedNormal));
            add("Reverse", () => tile.issuePlaybackCommand(CommonLib.PlaybackCmd.Rewind, CommonLib.PlaybackSpeed.SpeedNormal));
            add("2x", () => tile.issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.Speed2x));
            add("Step", () => tile.showNextFrame());
            add("Status", () =>
            {
                bool show = true;
                tile.setCurrTimeVisible(ref show);
                tile.setStatusBarVisible(ref show);
                tile.setRecStatusVisible(ref show);
                tile.setLockStatusVisible(ref show);
                string rec = "ON";
                tile.setRecordStatusTxt(ref rec);
                bool locked = true;
                tile.setLockStatus(ref locked);
            });
            add("Alert", () =>
            {
                tile.setAlertTime(DateTime.Now.AddSeconds(-20));
                tile.showAlert();
                tile.showBlinkBorder(true);
                tile.playAlertSound(false);
            });
            add("PTZ left", () => { tile.setPTZCmd(CommonLib.PtzCmd.MoveLeft); tile.doPTZOperation(); });
            add("Preset 1", () => tile.gotoCamPreset(1));
            add("Print", () => tile.printContents());
            add("Not logged in", () => tile.showNotLoggedInMsg());
            add("Browser", () => { tile.setViewerType(1); tile.playVideo(); });
            tile.Alert_Acknowledged += s => Console.WriteLine("alert acknowledged");
            tile.ButtonMouseDown += (s, type, e) => Console.WriteLine("button " + type);
            tile.PlaybackFinishedDisplayingSec += (s, t) => Console.WriteLine("displayed " + t);
            form.Load += (s, e) =>
            {
                tile.init(false, user, password, address, cam.ToString(), "Camera " + (cam + 1), "", "NVR", "Model", 10,
                          CommonLib.EPtzType.Optical, false, false, 0, codec, CommonLib.PlayerMode.Live);
                tile.showButtons(true, false, true, true, true, false, true, true, true);
                tile.setToolBarHover(true);
                tile.playVideo();
            };
            form.FormClosed += (s, e) => { tile.stopVideo(); if (nvr != null) nvr.Stop(); };
            Application.Run(form);
        }
    }
}
