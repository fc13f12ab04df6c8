using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GaldaNia;
using NvrStandIn;
using ObreTor;
using static PelneMex.CommonLib;

namespace Examples
{
    /// <summary>Examples.exe ObreTor [auto|stop] [nvr-address user password]: the advanced search of camera 0
    /// (camera index 0 of the given NVR; without one, a stand-in started here whose camera 0 shows motion in the
    /// top right cells from 20 to 40 seconds into the minute four minutes ago). Choose cells on the snapshot,
    /// Motion or Object, the times, and Search; a result plays when chosen. "auto" chooses the stand-in's motion
    /// cells, searches the three minutes from four minutes ago for motion and prints the results, the first of
    /// which plays; "stop" searches the last hour and presses Stop after two seconds. Message boxes are printed
    /// and closed in both.</summary>
    public static class ObreTor
    {
        public static void Run(string[] args)
        {
            string mode = args.Length > 0 ? args[0] : "";
            NvrServer nvr = args.Length < 4 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            string ip = nvr != null ? nvr.Address : args[1], user = nvr != null ? nvr.User : args[2], pwd = nvr != null ? nvr.Password : args[3];
            DateTime now = DateTime.Now, start = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, 0).AddMinutes(mode == "stop" ? -59 : -4);
            if (nvr != null)
                nvr.Camera(0).MotionSpans.Add(new KeyValuePair<DateTime, DateTime>(start.AddSeconds(20), start.AddSeconds(40)));

            var form = new Form { Text = "AdvSearchCtrl", ClientSize = new Size(840, 392) };
            var search = new AdvSearchCtrl { Dock = DockStyle.Fill };
            form.Controls.Add(search);
            // The search panel's and the results panel's own controls (the player holds controls of the same names).
            Func<string, Control> find = name => new[] { "panelLeft", "panelVideo" }.SelectMany(p => search.Controls[p].Controls.Find(name, false)).First();
            var timer = new Timer { Interval = 100 };
            DateTime stopAt = DateTime.MaxValue;
            timer.Tick += (s, e) =>
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                {
                    Console.WriteLine("message: " + box.Text);
                    box.Close();
                    Console.WriteLine("results: " + string.Join("; ", ((ComboBox)find("cmbSearchRes")).Items.Cast<object>()));
                }
                if (DateTime.Now < stopAt) return;
                stopAt = DateTime.MaxValue;
                ((Button)find("btnHideFill")).PerformClick();
                ((Button)find("btnStop")).PerformClick();
                Console.WriteLine("stopped; results: " + string.Join("; ", ((ComboBox)find("cmbSearchRes")).Items.Cast<object>()));
            };
            form.Shown += (s, e) =>
            {
                search.init(ip, "NVR", 0, "Camera 1", "", user, pwd, false, false, 0, VideoCodec.MJPEG);
                if (mode != "auto" && mode != "stop") return;
                timer.Start();
                // The cells of columns 12-15, rows 2-3 from the top, clicked as the mouse does.
                var grid = (GridControl)find("gridSelect");
                foreach (var p in new[] { new Point(245, 45), new Point(265, 45), new Point(285, 65), new Point(305, 65) })
                    typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance)
                        .Invoke(grid, new object[] { new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0) });
                ((RadioButton)find("rbMotion")).Checked = true;
                DateTime end = mode == "stop" ? start.AddMinutes(58) : start.AddMinutes(3);
                ((ComboBox)find("cmbStartHour")).SelectedIndex = start.Hour;
                ((ComboBox)find("cmbStartMin")).SelectedIndex = start.Minute;
                ((ComboBox)find("cmbEndHour")).SelectedIndex = end.Hour;
                ((ComboBox)find("cmbEndMin")).SelectedIndex = end.Minute;
                Console.WriteLine("searching " + start + " to " + end + " in cells " + string.Join(",", grid.getSelGridArray()));
                ((Button)find("btnSearch")).PerformClick();
                if (mode == "stop") stopAt = DateTime.Now.AddSeconds(2);
            };
            Application.Run(form);
            if (nvr != null) nvr.Stop();
        }
    }
}
