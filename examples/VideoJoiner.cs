using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using com.mivibex.Controls.VideoJoiner;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe VideoJoiner [ACC|H264] [clip ... joined.mp4]: 056's joiner joins the clips with the
    /// stand-in Mbxacc.exe (ACC, then exported to AVI by the stand-in exporter) or MP4Box.exe (H264) beside
    /// Examples.exe. Without clips it joins two 2-second test clips made with ffmpeg in the temp folder. Stop
    /// stops a join; the progress and the events go to the console.</summary>
    public static class VideoJoiner
    {
        public static void Run(string[] args)
        {
            VideoJoinerTools.AviExport.Register();
            bool acc = args.Length == 0 || !args[0].Equals("H264", StringComparison.OrdinalIgnoreCase);
            string[] clips;
            string dest;
            if (args.Length > 2)
            {
                clips = new string[args.Length - 2];
                Array.Copy(args, 1, clips, 0, clips.Length);
                dest = args[args.Length - 1];
            }
            else
            {
                string dir = Path.Combine(Path.GetTempPath(), "VideoJoiner");
                Directory.CreateDirectory(dir);
                clips = new[] { Path.Combine(dir, "clip1.mp4"), Path.Combine(dir, "clip2.mp4") };
                for (int i = 0; i < clips.Length; i++)
                    Process.Start(new ProcessStartInfo("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=size=160x120:rate=10:duration=2:decimals=" + i +
                        " -c:v " + (acc ? "mpeg4" : "libx264") + " -pix_fmt yuv420p \"" + clips[i] + "\"") { UseShellExecute = false }).WaitForExit();
                dest = Path.Combine(dir, "joined.mp4");
            }
            Form form = new Form { Text = "VideoJoiner", ClientSize = new Size(267, 150) };
            VideoJoinerUsrCtrl joiner = new VideoJoinerUsrCtrl { Dock = DockStyle.Fill };
            Button stop = new Button { Text = "Stop", Dock = DockStyle.Bottom };
            form.Controls.Add(joiner);
            form.Controls.Add(stop);
            joiner.Controls["lblCenterTxt"].TextChanged += (s, e) => Console.WriteLine(((Control)s).Text);
            joiner.OnProcessComplete += file => Console.WriteLine("OnProcessComplete " + file);
            joiner.OnErrorOccured += (ex, message) => Console.WriteLine("OnErrorOccured " + message);
            stop.Click += (s, e) => joiner.StopCombiningMPEG4ACC();
            form.Shown += (s, e) =>
            {
                joiner.Init();
                Console.WriteLine((acc ? "ACC" : "H264") + ": " + string.Join(" + ", clips) + " -> " + dest);
                joiner.StartCombiningMpeg4ACC(clips, dest, acc ? CommonLib.VideoCodec.ACC : CommonLib.VideoCodec.H264);
            };
            Application.Run(form);
        }
    }
}
