// NvrStandIn: the NVR's clock, camera list, snapshots and user checks (the CGIs of 026 JaldeVan and its users).
using System;
using System.Globalization;
using System.Text;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        [Cgi("/vz-cgi/getVZTime")]
        void GetVZTime(NvrRequest r)
        {
            r.Reply(Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
        }

        [Cgi("/vz-cgi/doCameraUserAuth")]
        void DoCameraUserAuth(NvrRequest r) { r.Reply("TRUE"); }

        /// <summary>One line a camera, 23 fields split by "|" (the order 042's ZerverCollectionInfo reads).</summary>
        [Cgi("/vz-cgi/getCamList")]
        void GetCamList(NvrRequest r)
        {
            var sb = new StringBuilder();
            foreach (var c in Cameras)
                sb.Append(string.Join("|", new[] {
                    c.Name, c.Index.ToString(), "StandIn", "Model" + c.Index, c.MotionRecording ? "MD" : "CONT",
                    c.Recording ? "RECYES" : "RECNO", c.Resolution.ToString(), "0", "1", "1",
                    c.Ptz ? "PTZYES" : "PTZNO", c.MotionRecording ? "MOTIONYES" : "MOTIONNO", c.FrameRate.ToString(), "30",
                    "00:00:00:00:00:" + c.Index.ToString("X2"), "ADMIN", "0", "0", "1", c.LockedOut ? "1" : "0",
                    c.Settings.ContainsKey("presetRestoreTime") ? c.Settings["presetRestoreTime"] : "0",
                    c.Settings.ContainsKey("alertRecordFPS") ? c.Settings["alertRecordFPS"] : c.FrameRate.ToString(),
                    c.Settings.ContainsKey("alertResolution") ? c.Settings["alertResolution"] : c.Resolution.ToString() })).Append('\n');
            r.Reply(sb.ToString());
        }

        [Cgi("/vz-cgi/currentSnapshot")]
        void CurrentSnapshot(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "No such camera"); return; }
            r.Reply(r.Camera.DrawFrame(Now), "image/jpeg");
        }

        /// <summary>The recorded frame of a camera at a time (minute given as minute= or min=); none in the future.</summary>
        [Cgi("/vz-cgi/snapshot")]
        void Snapshot(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "No such camera"); return; }
            DateTime t;
            try { t = new DateTime(r.Int("year", 0), r.Int("month", 0), r.Int("day", 0), r.Int("hour", 0), r.Int("minute", r.Int("min", 0)), 0).AddSeconds(r.Int("second", 0)); }
            catch (ArgumentException) { r.Fail(400, "Bad time"); return; }
            if (t > Now) { r.Fail(404, "No recording"); return; }
            r.Reply(r.Camera.DrawFrame(t), "image/jpeg");
        }
    }
}
