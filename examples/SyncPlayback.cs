using System;
using System.Drawing;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe SyncPlayback [cameras 1|2|4|9|16] [sync|single] [minutesAgo] [nvrAddress user password]:
    /// 050's SyncPlayback with one tile a camera of the NVR (the stand-in NVR started here when no address is given;
    /// its cameras 0 and 2 are MJPEG). Both play from minutesAgo (default 5) before now: "sync" (the default)
    /// picks that start on the control's sync bar, plays every tile from it and keeps them in step (choose
    /// another start there and press Search); "single" lays out the per-camera bar and plays every tile on its
    /// own. The control's own bars have search, play, pause, stop, reverse/forward, speed, next frame,
    /// snapshots and ISO export.</summary>
    public static class SyncPlayback
    {
        public static void Run(string[] args)
        {
            short count = args.Length > 0 ? short.Parse(args[0]) : (short)4;
            bool sync = args.Length < 2 || args[1] != "single";
            int ago = args.Length > 2 ? int.Parse(args[2]) : 5;
            NvrServer nvr = args.Length > 3 ? null : new NvrServer(NvrServer.FreePort(), "admin", "admin").Start();
            string address = nvr != null ? nvr.Address : args[3], user = args.Length > 4 ? args[4] : "admin", password = args.Length > 5 ? args[5] : "admin";

            CommonLib.Encrypted(false);
            var form = new Form { Text = "SyncPlayback - " + address, ClientSize = new Size(900, 700) };
            var view = new global::PelneMex.VideoControls.SyncPlayback { Dock = DockStyle.Fill };
            form.Controls.Add(view);
            view.camControlMouseDown += slot => Console.WriteLine("slot " + slot + " clicked");
            form.Load += (s, e) =>
            {
                view.createLayout(count, sync);
                DateTime start = DateTime.Now.AddMinutes(-ago);
                for (short slot = 0; slot < count; slot++)
                {
                    int cam = (slot % 2) * 2;
                    view.init(slot, address, cam, "Camera " + (cam + 1), "", "NVR", user, password, sync, false, false, 0,
                        CommonLib.VideoCodec.MJPEG, "");
                }
                if (sync)
                {
                    // The start is picked on the sync bar, as the user does there.
                    ((DateTimePicker)view.Controls.Find("dtSyncStartDate", true)[0]).Value = start.Date;
                    ((ComboBox)view.Controls.Find("cmbSyncHour", true)[0]).SelectedIndex = start.Hour;
                    ((ComboBox)view.Controls.Find("cmbSyncMin", true)[0]).SelectedIndex = start.Minute;
                    ((ComboBox)view.Controls.Find("cmbSyncSec", true)[0]).SelectedIndex = start.Second;
                    view.startPlayback();
                }
                else
                {
                    view.APPLY_ALL = true;
                    view.PlaybackVideo(start, start.AddMinutes(10));
                }
            };
            form.FormClosed += (s, e) => { view.stopPlayback(); if (nvr != null) nvr.Stop(); };
            Application.Run(form);
        }
    }
}
