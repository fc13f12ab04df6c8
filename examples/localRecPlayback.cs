using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Examples
{
    /// <summary>Examples.exe localRecPlayback [folder [iso]]: the local recording player (036) on a recording tree
    /// folder\yyyy\mm\dd\hh\mm\ss\*.jpg (by default the one the localRecPlaybackn example writes), with MPEG or ACC
    /// clips folder\yyyy\mm\dd\hh\*.mp4 chosen by their names, or container folders. On load it finds the
    /// recording's first and last time (autoTraverseBaseFolder); with "iso" it plays from the start, otherwise its
    /// search button searches between the times set (showing each frame it finds), then play, pause, reverse, speed
    /// and single step go through the frames found.</summary>
    public static class localRecPlayback
    {
        public static void Run(string[] args)
        {
            ComStandIns.ComServers.Register();   // 023's ACC player reads clips through them
            string folder = args.Length > 0 ? args[0] : localRecPlaybackn.WriteTree(Path.Combine(Path.GetTempPath(), "localrec-example"), new DateTime(2026, 12, 15, 10, 0, 0), 20, 2);
            var ctrl = new global::localRecPlayback.localRecPlaybackCtrl { Dock = DockStyle.Fill, VZ_MAC_ADDRESS = "00:11:22:33:44:55", CAMERA_INDEX = "1" };
            var form = new Form { Text = "localRecPlaybackCtrl - " + folder, ClientSize = new Size(640, 520) };
            form.Controls.Add(ctrl);
            ctrl.ImageInClipboard += (s, e) => Console.WriteLine("frame copied to the clipboard");
            ctrl.LocalRecPlayback_DragDropped += () => Console.WriteLine("dropped");
            form.Load += (s, e) =>
            {
                ctrl.VIDEO_PATH = folder;
                ctrl.ISO_PLAYBACK_MODE = args.Length > 1 && args[1] == "iso";
                ctrl.autoTraverseBaseFolder();
                Console.WriteLine(ctrl.Controls.Find("TimeSpan_Lbl", true)[0].Text);
            };
            Application.Run(form);
        }
    }
}
