// NvrStandIn: camera control, recording settings and admin CGIs (026 JaldeVan, 025, 055 SELRABEX).
using System;
using System.Collections.Concurrent;
using System.Globalization;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        /// <summary>Live stream UIDs and when each was last touched (touchLiveUID, killLiveMjpg).</summary>
        public readonly ConcurrentDictionary<string, DateTime> LiveUids = new ConcurrentDictionary<string, DateTime>();
        /// <summary>Network settings written by setZerverStaticIP.</summary>
        public readonly ConcurrentDictionary<string, string> Network = new ConcurrentDictionary<string, string>();

        /// <summary>Runs the change on the camera the request names and answers TRUE, or 404.</summary>
        private static void OnCamera(NvrRequest r, Action<NvrCamera> change)
        {
            var c = r.Camera;
            if (c == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            lock (c) change(c);
            r.Reply("TRUE");
        }

        [Cgi("/vz-cgi/camMove")]
        void CamMove(NvrRequest r)
        {
            var c = r.Camera;
            if (c == null || !c.Ptz) { r.Fail(404, "FAILURE: no PTZ camera"); return; }
            lock (c) if (!c.Step(r.Query("direction") ?? r.Query("zsense"))) { r.Fail(400, "FAILURE: bad direction"); return; }
            r.Reply("TRUE");
        }

        /// <summary>pan= and tilt= name a point of the picture, 0-100 across and down, 50/50 its centre: the camera turns by the point's offset from the centre.</summary>
        [Cgi("/vz-cgi/moveCamBy")]
        void MoveCamBy(NvrRequest r) { OnCamera(r, c => { c.Pan += r.Int("pan", 50) - 50; c.Tilt -= r.Int("tilt", 50) - 50; }); }

        [Cgi("/vz-cgi/moveCamToCoord")]
        void MoveCamToCoord(NvrRequest r)
        {
            OnCamera(r, c => { c.Pan = r.Int("pan", c.Pan); c.Tilt = r.Int("tilt", c.Tilt); c.Zoom = r.Int("zoom", c.Zoom); });
        }

        [Cgi("/vz-cgi/startAxisContinuousMove")]
        void StartAxisContinuousMove(NvrRequest r)
        {
            OnCamera(r, c =>
            {
                c.StopMove();
                c.Moving = (r.Query("direction") ?? "").ToLowerInvariant();
                string kind = c.Moving == "left" || c.Moving == "right" ? "pan" : c.Moving == "up" || c.Moving == "down" ? "tilt" : "zoom";
                c.MoveSpeed = r.Int("speed", c.Settings.ContainsKey("speed." + kind) ? int.Parse(c.Settings["speed." + kind]) : 50);
                c.MoveStarted = DateTime.Now;
            });
        }

        [Cgi("/vz-cgi/stopAxisContinuousMove")]
        void StopAxisContinuousMove(NvrRequest r) { OnCamera(r, c => c.StopMove()); }

        [Cgi("/vz-cgi/axisContinuousMoveSpeed")]
        void AxisContinuousMoveSpeed(NvrRequest r)
        {
            var c = r.Camera;
            if (c == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            string key = "speed." + r.Query("move");
            if (r.Query("opCode") == "set") { c.Settings[key] = r.Int("speed", 50).ToString(); r.Reply("TRUE"); }
            else r.Reply(c.Settings.ContainsKey(key) ? c.Settings[key] : "50");
        }

        [Cgi("/vz-cgi/setPreset")]
        void SetPreset(NvrRequest r) { OnCamera(r, c => c.Presets[r.Int("posnIndex", 0)] = new[] { c.Pan, c.Tilt, c.Zoom }); }

        [Cgi("/vz-cgi/gotoPreset")]
        void GotoPreset(NvrRequest r)
        {
            var c = r.Camera;
            int[] p;
            if (c == null || !c.Presets.TryGetValue(r.Int("posnIndex", -1), out p)) { r.Fail(404, "FAILURE: no such preset"); return; }
            lock (c) { c.Pan = p[0]; c.Tilt = p[1]; c.Zoom = p[2]; }
            r.Reply("TRUE");
        }

        [Cgi("/vz-cgi/cameraLockOut")]
        void CameraLockOut(NvrRequest r) { OnCamera(r, c => c.LockedOut = r.Int("lockout", 0) != 0); }

        [Cgi("/vz-cgi/startRec")]
        void StartRec(NvrRequest r) { OnCamera(r, c => { c.Recording = true; c.MotionRecording = false; }); }

        [Cgi("/vz-cgi/stopRec")]
        void StopRec(NvrRequest r) { OnCamera(r, c => { c.Recording = false; c.MotionRecording = false; }); }

        [Cgi("/vz-cgi/startCamMD")]
        void StartCamMD(NvrRequest r) { OnCamera(r, c => { c.Recording = false; c.MotionRecording = true; }); }

        [Cgi("/vz-cgi/start247RecMD")]
        void Start247RecMD(NvrRequest r) { OnCamera(r, c => { c.Recording = true; c.MotionRecording = true; }); }

        /// <summary>frameRate= sets the normal fetch rate; normalFetchFPS/normalRecordFPS/alertFetchFPS/alertRecordFPS set theirs; allCams=1 sets every camera.</summary>
        [Cgi("/vz-cgi/setFrameRate")]
        void SetFrameRate(NvrRequest r)
        {
            Action<NvrCamera> set = c =>
            {
                if (r.Query("frameRate") != null) c.FrameRate = r.Int("frameRate", c.FrameRate);
                foreach (var k in new[] { "normalFetchFPS", "normalRecordFPS", "alertFetchFPS", "alertRecordFPS" })
                    if (r.Query(k) != null) { c.Settings[k] = r.Int(k, 0).ToString(); if (k == "normalFetchFPS") c.FrameRate = r.Int(k, 0); }
            };
            if (r.Int("allCams", 0) == 1) { lock (Cameras) Cameras.ForEach(set); r.Reply("TRUE"); }
            else OnCamera(r, set);
        }

        [Cgi("/vz-cgi/setRecordingRes")]
        void SetRecordingRes(NvrRequest r) { OnCamera(r, c => c.Resolution = r.Int("recordingRes", c.Resolution)); }

        [Cgi("/vz-cgi/setAlertResAction")]
        void SetAlertResAction(NvrRequest r) { OnCamera(r, c => c.Settings["alertResolution"] = r.Int("alertResolution", 0).ToString()); }

        [Cgi("/vz-cgi/setAlertResFPS")]
        void SetAlertResFPS(NvrRequest r) { OnCamera(r, c => { c.Settings["increaseFPSOnAlert"] = "true"; c.Settings["increaseResolutionOnAlert"] = "true"; }); }

        [Cgi("/vz-cgi/camAlertRRF")]
        void CamAlertRRF(NvrRequest r)
        {
            OnCamera(r, c =>
            {
                c.Settings["increaseResolutionOnAlert"] = (r.Int("enableHighRes", 0) != 0).ToString().ToLowerInvariant();
                c.Settings["increaseFPSOnAlert"] = (r.Int("enableHighFPS", 0) != 0).ToString().ToLowerInvariant();
            });
        }

        [Cgi("/vz-cgi/setPresetRestoreTime")]
        void SetPresetRestoreTime(NvrRequest r) { OnCamera(r, c => c.Settings["presetRestoreTime"] = r.Int("presetRestoreTime", 0).ToString()); }

        [Cgi("/vz-cgi/setGenericCameraProperty")]
        void SetGenericCameraProperty(NvrRequest r)
        {
            if (string.IsNullOrEmpty(r.Query("propertyName"))) { r.Fail(400, "FAILURE: no property"); return; }
            OnCamera(r, c => c.Settings[r.Query("propertyName")] = r.Query("propertyValue") ?? "");
        }

        [Cgi("/admin-cgi/deleteCamera")]
        void DeleteCamera(NvrRequest r)
        {
            var c = r.Camera;
            if (c == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            lock (Cameras) Cameras.Remove(c);
            r.Reply("TRUE");
        }

        /// <summary>Finds the wired cameras that are not in the list (deleted ones) and adds them back.</summary>
        [Cgi("/admin-cgi/discoverCameras")]
        void DiscoverCameras(NvrRequest r)
        {
            int found = 0;
            lock (Cameras)
                for (int i = 0; i < Wired; i++)
                    if (Cameras.Find(c => c.Index == i) == null) { Cameras.Add(new NvrCamera(i)); found++; }
            lock (Cameras) Cameras.Sort((a, b) => a.Index.CompareTo(b.Index));
            r.Reply(found.ToString());
        }

        [Cgi("/ssl-cgi/admin/setZerverStaticIP")]
        void SetZerverStaticIP(NvrRequest r)
        {
            foreach (var k in new[] { "ipAddress", "subnetMask", "broadcast", "gateway", "enabled", "dns", "domain", "wins" })
                if (r.Query(k) != null) Network[k] = r.Query(k);
            r.Reply("TRUE");
        }

        [Cgi("/vz-cgi/touchLiveUID")]
        void TouchLiveUID(NvrRequest r)
        {
            string uid = r.Query("UID");
            if (uid == null || !LiveUids.ContainsKey(uid)) { r.Fail(404, "FAILURE: no such stream"); return; }
            LiveUids[uid] = DateTime.Now;
            r.Reply("TRUE");
        }

        [Cgi("/vz-cgi/killLiveMjpg")]
        void KillLiveMjpg(NvrRequest r)
        {
            DateTime t;
            if (r.Query("UID") == null || !LiveUids.TryRemove(r.Query("UID"), out t)) { r.Fail(404, "FAILURE: no such stream"); return; }
            r.Reply("TRUE");
        }
    }
}
