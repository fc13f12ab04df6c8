// NvrStandIn: the NVR's live alert stream (receiveAlerts) and the alerts it raises: raiseAlarm, raiseAlarmVizionX,
// and SendAlert, the stand-in's own call with which tests and examples make a camera send an alert of any kind.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        public static readonly string[] AlertKinds = { "CAMMD", "VZMD", "USERPANIC", "VIZIONX", "OBJECTVIDEO", "ACOUSTIC SENSOR", "VIDEOLOSS" };

        private sealed class AlertListener
        {
            public bool AllCams;
            public int[] Cams;
            public readonly BlockingCollection<string> Queue = new BlockingCollection<string>();
        }

        private readonly List<AlertListener> alertListeners = new List<AlertListener>();

        /// <summary>How many receiveAlerts streams are open.</summary>
        public int AlertListeners { get { lock (alertListeners) return alertListeners.Count; } }

        /// <summary>Camera camIndex sends an alert of this kind (one of AlertKinds) to every stream that listens to it.</summary>
        public void SendAlert(string kind, int camIndex, string message = null)
        {
            Publish(camIndex, AlertLine(kind, camIndex, message, User, 0, 0, 0));
        }

        private void Publish(int camIndex, string line)
        {
            lock (alertListeners)
                foreach (var l in alertListeners)
                    if (l.AllCams || l.Cams.Contains(camIndex)) l.Queue.Add(line);
        }

        /// <summary>One alert line: "cam,KIND:time=y/M/d/H/m/s:fields", the fields of each kind split by ':'.</summary>
        private string AlertLine(string kind, int cam, string message, string from, int x, int y, int count)
        {
            var t = Now;
            var c = Camera(cam);
            string name = c != null ? c.Name : "Camera " + (cam + 1);
            if (message != null) message = message.Replace(',', ' ').Replace(':', ' ');
            string date = t.Year + ":" + t.Month + ":" + t.Day;
            string rest;
            switch (kind)
            {
                case "CAMMD": rest = message ?? "Motion detected on " + name; break;
                case "VZMD": rest = (message ?? "Region 1") + ":" + date + ":R1P1=0/R1P2=" + (c != null ? c.Width : 0) + "/R1P3=" + (c != null ? c.Height : 0); break;
                case "USERPANIC": rest = from + ":" + (message ?? "Panic"); break;
                case "VIZIONX": rest = (message ?? "Object seen") + ":" + date + ":" + t.Hour + ":" + t.Minute + ":" + x + ":" + y + ":" + count; break;
                case "OBJECTVIDEO": rest = message ?? "Rule triggered"; break;
                case "ACOUSTIC SENSOR": rest = (message ?? "Sound detected") + ":" + (count > 0 ? count : 80); break;
                case "VIDEOLOSS": rest = name + ":" + (message ?? "Video lost on " + name); break;
                default: throw new ArgumentException("Unknown alert kind " + kind);
            }
            return cam + "," + kind + ":time=" + t.Year + "/" + t.Month + "/" + t.Day + "/" + t.Hour + "/" + t.Minute + "/" + t.Second + ":" + rest;
        }

        /// <summary>A multipart text stream (boundary "theboundary"), one alert a part, NOP every 20 s, until the client goes.</summary>
        [Cgi("/vz-cgi/receiveAlerts")]
        void ReceiveAlerts(NvrRequest r)
        {
            var l = new AlertListener
            {
                AllCams = r.Int("allCams", 0) == 1,
                Cams = (r.Query("camIndex") ?? "").Split(',').Select(s => { int i; return int.TryParse(s, out i) ? i : -1; }).ToArray()
            };
            r.Context.Response.ContentType = "multipart/mixed; boundary=theboundary";
            r.Context.Response.SendChunked = true;
            lock (alertListeners) alertListeners.Add(l);
            try
            {
                string line = "NOP";
                while (true)
                {
                    var part = Encoding.ASCII.GetBytes("--theboundary\r\nContent-Type: text/plain\r\n\r\n" + line + "\r\n");
                    r.Output.Write(part, 0, part.Length);
                    r.Output.Flush();
                    if (!l.Queue.TryTake(out line, 20000)) line = "NOP";
                }
            }
            catch (Exception) { }
            finally { lock (alertListeners) alertListeners.Remove(l); }
        }

        [Cgi("/vz-cgi/raiseAlarm")]
        void RaiseAlarm(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            Publish(r.Camera.Index, AlertLine("USERPANIC", r.Camera.Index, r.Query("message"), User, 0, 0, 0));
            r.Reply("TRUE");
        }

        [Cgi("/vz-cgi/raiseAlarmVizionX")]
        void RaiseAlarmVizionX(NvrRequest r)
        {
            if (r.Camera == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            string what = string.Join(" ", new[] { r.Query("message"), r.Query("direction"), r.Query("speed") }.Where(s => !string.IsNullOrEmpty(s)));
            Publish(r.Camera.Index, AlertLine("VIZIONX", r.Camera.Index, what, User,
                r.Int("xPosition", 0), r.Int("yPosition", 0), r.Int("peopleCount", 0)));
            r.Reply("TRUE");
        }
    }
}
