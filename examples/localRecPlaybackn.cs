using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

namespace Examples
{
    /// <summary>Examples.exe localRecPlaybackn [folder [start end]]: the older local recording player (017) on a
    /// recording tree folder\yyyy\mm\dd\hh\mm\ss\*.jpg (by default one that is written here: 20 seconds of
    /// 2 frames each from 10:00:00 on 15 Dec 2026), searched from start to end (yyyy-MM-ddTHH:mm:ss) on load. Its
    /// buttons play, pause, stop and play back; the slider steps; the speed slider sets the frames a second;
    /// clicking the control asks the host to copy (printed here).</summary>
    public static class localRecPlaybackn
    {
        public static void Run(string[] args)
        {
            string folder = args.Length > 0 ? args[0] : WriteTree(Path.Combine(Path.GetTempPath(), "localrec-example"), new DateTime(2026, 12, 15, 10, 0, 0), 20, 2);
            DateTime start = args.Length > 2 ? DateTime.Parse(args[1]) : new DateTime(2026, 12, 15, 10, 0, 0);
            DateTime end = args.Length > 2 ? DateTime.Parse(args[2]) : start.AddMinutes(1);

            var ctrl = new global::localRecPlaybackn.localRecPlaybackCtrln();
            var form = new Form { Text = "localRecPlaybackCtrln - " + folder, ClientSize = ctrl.Size };
            form.Controls.Add(ctrl);
            ctrl.VIDEO_PATHChange += () => Console.WriteLine("VIDEO_PATH " + ctrl.VIDEO_PATH);
            ctrl.cpToClipBtnClick += (s, e) => Console.WriteLine("copy to the clipboard asked");
            form.Load += (s, e) =>
            {
                ctrl.init();
                ctrl.VIDEO_PATH = folder;
                SetRange(ctrl, start, end);
                ctrl.doSearchPlayBack();
                Console.WriteLine(ctrl.Controls["timeStamp_Txt"].Text);
            };
            Application.Run(form);
        }

        /// <summary>Sets the search's start and end in the control's date and time pickers.</summary>
        public static void SetRange(Control ctrl, DateTime start, DateTime end)
        {
            ((DateTimePicker)ctrl.Controls.Find("startDate_DT", true)[0]).Value = start.Date;
            ((DateTimePicker)ctrl.Controls.Find("startTime_DT", true)[0]).Value = start;
            ((DateTimePicker)ctrl.Controls.Find("endDate_DT", true)[0]).Value = end.Date;
            ((DateTimePicker)ctrl.Controls.Find("endTime_DT", true)[0]).Value = end;
        }

        /// <summary>Writes a recording tree of the given seconds from start with the given frames a second, each frame
        /// a picture of its time, in folder\yyyy\mm\dd\hh\mm\ss\c1-MM-dd-yyyy-HH_mm_ss_fff.jpg.</summary>
        public static string WriteTree(string folder, DateTime start, int seconds, int perSecond)
        {
            for (int i = 0; i < seconds * perSecond; i++)
            {
                DateTime t = start.AddMilliseconds(i * 1000 / perSecond);
                string dir = Path.Combine(folder, t.ToString("yyyy"), t.ToString("MM"), t.ToString("dd"), t.ToString("HH"), t.ToString("mm"), t.ToString("ss"));
                Directory.CreateDirectory(dir);
                using (var bmp = new Bitmap(320, 240))
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    g.Clear(Color.FromArgb(40, 60 + 8 * (i % 20), 90));
                    g.DrawString(t.ToString("HH:mm:ss.fff"), new Font(FontFamily.GenericSansSerif, 24), Brushes.White, 40, 100);
                    bmp.Save(Path.Combine(dir, "c1-" + t.ToString("MM-dd-yyyy-HH_mm_ss_fff") + ".jpg"), ImageFormat.Jpeg);
                }
            }
            return folder;
        }
    }
}
