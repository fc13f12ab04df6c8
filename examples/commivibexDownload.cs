/*
 * Runs a MivibexRecorder in a form to export two minutes of one camera, starting three minutes
 * ago. The source is the given NVR, or an NvrServer started on a free port when fewer than five
 * arguments are given. With the local server, the first export uses the password "wrong", and a
 * 200 ms timer waits until no download is running, then retries once with the right password. The
 * first file written to disk stops the export, and the timer then resumes it once. Completion
 * closes the form, and the local server is stopped afterwards.
 */
using System;
using System.Windows.Forms;
using com.mivibex.Download;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe commivibexDownload [camIndex folder [nvr-address user password]]: a MivibexRecorder
    /// downloads 2 minutes of the camera from three minutes ago (2 frames a second) from the NVR (without an
    /// address a stand-in started here, where a wrong password is tried first and refused); it is stopped
    /// after the first file and resumed, and shows its events.</summary>
    public static class commivibexDownload
    {
        public static void Run(string[] args)
        {
            string cam = args.Length > 0 ? args[0] : "1";
            string folder = args.Length > 1 ? args[1] : System.IO.Path.Combine(System.IO.Path.GetTempPath(), "commivibexDownload-example");
            NvrServer nvr = args.Length < 5 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            string ip = nvr != null ? nvr.Address : args[2], user = nvr != null ? nvr.User : args[3], pwd = nvr != null ? nvr.Password : args[4];
            // For a run at 14:05:00 the range is 14:02:00 to 14:04:00. setLocalRecordingDates gets
            // both dates and also their hours, minutes and seconds.
            DateTime start = DateTime.Now.AddMinutes(-3), end = start.AddMinutes(2);

            var form = new Form { Text = "MivibexRecorder", Width = 360, Height = 140 };
            var rec = new MivibexRecorder { Dock = DockStyle.Fill, ViewFR = 2, FOR_EXPORT_ONLY = true };
            form.Controls.Add(rec);
            bool stopped = false, refused = nvr != null;
            rec.OnErrorOccured += (ex, msg) => Console.WriteLine("error: " + msg);
            rec.OnFileDownloadedToDisk += (s, path) =>
            {
                Console.WriteLine("on disk: " + path);
                // The stopped flag lets only the first downloaded file call stopExport, and it
                // tells the timer that a resume is due.
                if (!stopped) { stopped = true; Console.WriteLine("stopExport"); rec.stopExport(); }
            };
            rec.OnDownloadComplete += (s, zerver, camIndex) =>
            {
                Console.WriteLine("camera " + camIndex + " of " + zerver + " downloaded");
                // BeginInvoke queues Close on the form's thread instead of closing the form inside
                // the recorder's event.
                form.BeginInvoke((MethodInvoker)form.Close);
            };
            var poll = new Timer { Interval = 200 };
            poll.Tick += (s, e) =>
            {
                if (rec.IsDownloading) return;
                if (refused)
                {
                    refused = false;
                    rec.Password = pwd;
                    rec.startExport();
                }
                else if (stopped)
                {
                    poll.Stop();
                    Console.WriteLine("resumeExport");
                    rec.resumeExport();
                }
            };
            form.Shown += (s, e) =>
            {
                rec.recordingInit(ip, cam, "NVR", "", "Camera " + cam, "", "", folder, user, refused ? "wrong" : pwd, CommonLib.VideoCodec.MPEG);
                rec.setLocalRecordingDates(start, end, start.Hour, start.Minute, start.Second, end.Hour, end.Minute, end.Second);
                rec.startExport();
                poll.Start();
            };
            Application.Run(form);
            if (nvr != null) nvr.Stop();
        }
    }
}
