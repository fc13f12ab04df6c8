using System;
using System.IO;
using System.Windows.Forms;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe ZExportControl [slots [nvr-address user password]]: a ZExportControl of 1, 2 or 4 slots,
    /// camera i of the NVR (without an address a stand-in started here) in slot i, exports the 10 seconds of two
    /// minutes ago to a folder under the temp folder; the form closes when every slot is done.</summary>
    public static class ZExportControl
    {
        public static void Run(string[] args)
        {
            short slots = args.Length > 0 ? short.Parse(args[0]) : (short)2;
            NvrServer nvr = args.Length < 4 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            string ip = nvr != null ? nvr.Address : args[1], user = nvr != null ? nvr.User : args[2], pwd = nvr != null ? nvr.Password : args[3];
            string folder = Path.Combine(Path.GetTempPath(), "ZExportControl-example-" + DateTime.Now.Ticks);
            DateTime start = DateTime.Now.AddMinutes(-2), end = start.AddSeconds(10);

            var form = new Form { Text = "ZExportControl", Width = 600, Height = 400 };
            var export = new global::ZExportControl.ZExportControl { Dock = DockStyle.Fill };
            form.Controls.Add(export);
            export.createLayout(slots, true);
            for (short i = 0; i < slots; i++)
                export.recordingInit(i, ip, i.ToString(), "NVR", "", "Camera " + (i + 1), "", "", folder, user, pwd,
                    i % 2 == 0 ? CommonLib.VideoCodec.MJPEG : CommonLib.VideoCodec.MPEG, false);
            export.setLocalRecordingDatesForAllSlots(start, end, start.Hour, start.Minute, start.Second, end.Hour, end.Minute, end.Second);
            int done = 0;
            export.camControlDownloadComplete += (slot, zerver, cam) =>
            {
                Console.WriteLine("slot " + slot + ": camera " + cam + " of " + zerver + " downloaded");
                if (++done == slots) form.BeginInvoke((MethodInvoker)form.Close);
            };
            form.Shown += (s, e) => { for (int i = 0; i < slots; i++) export.startExport(i); };
            Application.Run(form);
            Console.WriteLine(Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Length + " files under " + folder);
            if (nvr != null) nvr.Stop();
        }
    }
}
