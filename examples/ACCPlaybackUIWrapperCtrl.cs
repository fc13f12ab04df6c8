using System;
using System.IO;
using System.Windows.Forms;
using NvrStandIn;

namespace Examples
{
    /// <summary>Examples.exe ACCPlaybackUIWrapperCtrl [camIndex [nvr-address user password]]: the ACC playback control
    /// downloads 4 seconds of an ACC camera from three minutes ago (two clips, one a minute) from the NVR (without an
    /// address a stand-in started here, its camera 1 set to ACC) and plays them in turn through the player stand-in,
    /// then stops and plays them back in reverse; it shows the clip and pane events (click the picture).</summary>
    public static class ACCPlaybackUIWrapperCtrl
    {
        public static void Run(string[] args)
        {
            ComStandIns.ComServers.Register();
            string cam = args.Length > 0 ? args[0] : "1";
            NvrServer nvr = args.Length < 4 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            if (nvr != null) nvr.Camera(int.Parse(cam)).Codec = "acc";
            string ip = nvr != null ? nvr.Address : args[1], user = nvr != null ? nvr.User : args[2], pwd = nvr != null ? nvr.Password : args[3];
            DateTime minute = (nvr != null ? nvr.Now : DateTime.Now).AddMinutes(-3);
            DateTime start = new DateTime(minute.Year, minute.Month, minute.Day, minute.Hour, minute.Minute, 58);
            string folder = Path.Combine(Path.GetTempPath(), "ACCPlayback" + Guid.NewGuid().ToString("N"));

            var form = new Form { Text = "ACCPlaybackUIWrapperCtrl", ClientSize = new System.Drawing.Size(378, 334) };
            var ctrl = new global::ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl { Dock = DockStyle.Fill };
            form.Controls.Add(ctrl);
            int ends = 0;
            bool reverse = false;
            ctrl.OnFinishedPlayingSecond += (t, file) => { if (t.Millisecond < 60) Console.WriteLine("playing " + t.ToString("HH:mm:ss.ff")); };
            ctrl.OnPaneSelected += (camera, pane) => Console.WriteLine("pane " + pane + " selected, camera " + camera);
            ctrl.OnClipEndReached += (t, file) =>
            {
                Console.WriteLine("clip end " + t.ToString("HH:mm:ss.ff") + " " + Path.GetFileName(file));
                if (++ends == 2) form.BeginInvoke((MethodInvoker)ctrl.StopPlayback);
            };
            ctrl.OnCursorAtClipBeginning += (t, file) =>
            {
                Console.WriteLine("clip beginning " + t.ToString("HH:mm:ss.ff") + " " + Path.GetFileName(file));
                if (Path.GetFileName(file).EndsWith(start.ToString("-yyyy-MM-dd-HH_mm_ss") + ".mp4")) form.BeginInvoke((MethodInvoker)form.Close);
            };
            var poll = new Timer { Interval = 100 };
            poll.Tick += (s, e) =>
            {
                if (ends < 2 || reverse || ctrl.IsPlaying) return;
                reverse = true;
                Console.WriteLine("stopped; playing in reverse");
                ctrl.StartPlayReverseFromPlayList();
            };
            form.Shown += (s, e) =>
            {
                ctrl.DownloadAndStartPlayback(ip, cam, nvr != null ? nvr.Camera(int.Parse(cam)).Name : "Camera " + cam, "NVR", "", "", folder, user, pwd, "", start, start.AddSeconds(4));
                poll.Start();
            };
            Application.Run(form);
            if (nvr != null) nvr.Stop();
            Directory.Delete(folder, true);
        }
    }
}
