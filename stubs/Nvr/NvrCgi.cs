// NvrStandIn: the NVR's clock, camera list, snapshots, live page and user checks (the CGIs of 026 JaldeVan and its users).
using System;
using System.Globalization;
using System.Security;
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
            lock (Cameras)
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

        /// <summary>The live page of a camera (026's getLiveVideoUrl): its picture now, at the asked width and height.</summary>
        [Cgi("/vz-cgi/singleCam")]
        void SingleCam(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "No such camera"); return; }
            r.Reply(r.Camera.DrawFrame(Now, r.Int("width", 0), r.Int("height", 0)), "image/jpeg");
        }

        /// <summary>The recorded frame of a camera at a time (minute given as minute= or min=); none in the future.</summary>
        [Cgi("/vz-cgi/snapshot")]
        void Snapshot(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "No such camera"); return; }
            DateTime t;
            try { t = new DateTime(r.Int("year", 0), r.Int("month", 0), r.Int("day", 0), r.Int("hour", 0), r.Int("minute", r.Int("min", 0)), 0).AddSeconds(r.Int("second", 0)); }
            catch (ArgumentException) { r.Fail(400, "Bad time"); return; }
            if (t > Now || t < RecordedSince) { r.Fail(404, "No recording"); return; }
            r.Reply(r.Camera.DrawFrame(t), "image/jpeg");
        }

        [Cgi("/cgi-bin/getVersion")]
        void GetVersion(NvrRequest r) { r.Reply("NvrStandIn " + GetType().Assembly.GetName().Version); }

        [Cgi("/vz-cgi/isUserAdmin")]
        void IsUserAdmin(NvrRequest r) { r.Reply(r.Query("username") == User && r.Query("password") == Password ? "YES" : "NO"); }

        /// <summary>Camera N's live stream, served by Rtsp.cs, after a status word and a colon as 003 BelmeTra reads the
        /// reply (it drops what precedes the first colon, and a reply that starts with FAILURE is an error).</summary>
        [Cgi("/vz-cgi/getLiveViewRTSP_URL")]
        void GetLiveViewRTSP_URL(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            r.Reply("SUCCESS: rtsp://127.0.0.1:" + (RtspBasePort + r.Camera.Index) + "/camera" + r.Camera.Index + ".sdp");
        }

        /// <summary>The first recorded second of the camera between sh:sm and eh:em of the day, or NONE.</summary>
        [Cgi("/vz-cgi/findFirstRec")]
        void FindFirstRec(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            DateTime from, to;
            try
            {
                var day = new DateTime(r.Int("year", 0), r.Int("month", 0), r.Int("day", 0));
                from = day.AddHours(r.Int("sh", 0)).AddMinutes(r.Int("sm", 0));
                to = day.AddHours(r.Int("eh", 0)).AddMinutes(r.Int("em", 0));
            }
            catch (ArgumentException) { r.Fail(400, "FAILURE: bad date"); return; }
            if (from < RecordedSince) from = RecordedSince;
            r.Reply(from <= to && from <= Now ? from.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) : "NONE");
        }

        static readonly string[] resolutions = { "QCIF", "CIF", "FOURCIF" };

        /// <summary>The camera list as 052's XmlSerializer reads it: ArrayOfTXVZCamera with one element a field.</summary>
        [Cgi("/vz-cgi/getCamListXML")]
        void GetCamListXML(NvrRequest r)
        {
            var sb = new StringBuilder("<?xml version=\"1.0\"?>\n<ArrayOfTXVZCamera>\n");
            lock (Cameras)
                foreach (var c in Cameras)
                {
                    Func<string, string, string> set = (k, d) => c.Settings.ContainsKey(k) ? c.Settings[k] : d;
                    string mode = c.Recording ? (c.MotionRecording ? "ALWAYS_ALARM_ON" : "ALWAYS") : (c.MotionRecording ? "NORMAL_OFF_ALARM_ON" : "OFF");
                    string res = resolutions[Math.Max(0, Math.Min(2, c.Resolution))];
                    string alertRes = resolutions[Math.Max(0, Math.Min(2, int.Parse(set("alertResolution", c.Resolution.ToString()))))];
                    var fields = new[] {
                        "name", c.Name, "camIndex", c.Index.ToString(), "brand", "StandIn", "model", "Model" + c.Index,
                        "recordingMode", mode, "recordingResolutionNormalMode", res, "recordingResolutionAlarmMode", alertRes,
                        "presetTourIntervalType", "0", "zoomStep", "1", "alarmPrebufferInSeconds", "5", "alarmPostBufferInSeconds", "10",
                        "isPTZ", c.Ptz ? "true" : "false", "fpsFetchNormal", c.FrameRate.ToString(),
                        "fpsFetchAlarm", set("alertFetchFPS", c.FrameRate.ToString()), "fpsRecNormal", set("normalRecordFPS", c.FrameRate.ToString()),
                        "fpsRecAlarm", set("alertRecordFPS", c.FrameRate.ToString()), "macAddress", "00:00:00:00:00:" + c.Index.ToString("X2"),
                        "userLevel", "ADMIN", "ipCamOrEncoder", "IP_CAM", "encoderChannel", "0", "userCanLockout", "true",
                        "currentLockoutStatus", c.LockedOut ? "true" : "false", "presetRestoreTime", set("presetRestoreTime", "0"),
                        "increaseFPSOnAlert", set("increaseFPSOnAlert", "false"), "increaseResolutionOnAlert", set("increaseResolutionOnAlert", "false"),
                        "uniqueID", set("camUniqueID", ""), "codec", c.Codec, "siteName", "StandIn site", "isMegaPixel", c.Width > 640 ? "true" : "false" };
                    sb.Append("  <TXVZCamera>");
                    for (int i = 0; i < fields.Length; i += 2)
                        sb.Append('<').Append(fields[i]).Append('>').Append(SecurityElement.Escape(fields[i + 1])).Append("</").Append(fields[i]).Append('>');
                    sb.Append("</TXVZCamera>\n");
                }
            r.Reply(sb.Append("</ArrayOfTXVZCamera>\n").ToString(), "text/xml");
        }
    }
}
