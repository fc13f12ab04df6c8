// NvrStandIn: recording downloads (what 048's MivibexRecorder asks for). /vz-cgi/downloadRecording answers a
// camera's recording from startSec to endSec (inclusive) of one minute, cut to what is recorded (RecordedSince
// to Now): an MJPEG camera's as a multipart JPEG stream (a part each frame with Content-Length and
// Pragma "time;sequence;copies", ended by "--theboundary"), an MPEG-4 camera's as an MP4 clip that ffmpeg
// encodes from the frames the camera draws, an ACC camera's (Codec "acc", set by a test or example) as an
// export in the stand-in export format of stubs/ComStandIns (all key frames), which the ACC player stand-in
// plays. fpsLimit lowers the frame rate. No recording in the range: 404.
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        [Cgi("/vz-cgi/downloadRecording")]
        void DownloadRecording(NvrRequest r)
        {
            NvrCamera cam = r.Camera;
            if (cam == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            DateTime minute;
            try { minute = new DateTime(r.Int("year", 0), r.Int("month", 0), r.Int("day", 0), r.Int("hour", 0), r.Int("minute", 0), 0); }
            catch (ArgumentException) { r.Fail(400, "FAILURE: bad date"); return; }
            int startSec = r.Int("startSec", 0), endSec = r.Int("endSec", 59);
            if (startSec < 0 || endSec > 59 || startSec > endSec) { r.Fail(400, "FAILURE: bad seconds"); return; }
            DateTime from = minute.AddSeconds(startSec), to = minute.AddSeconds(endSec + 1);
            DateTime since = new DateTime((RecordedSince.Ticks + TimeSpan.TicksPerSecond - 1) / TimeSpan.TicksPerSecond * TimeSpan.TicksPerSecond);
            if (from < since) from = since;
            if (to > Now) to = Now;
            if (from >= to) { r.Fail(404, "FAILURE: no recording"); return; }
            int fps = r.Int("fpsLimit", 0);
            if (fps <= 0 || fps > cam.FrameRate) fps = cam.FrameRate;
            int frames = (int)((to - from).TotalSeconds * fps);

            if (cam.Codec == "mjpeg")
            {
                r.Context.Response.ContentType = "multipart/x-mixed-replace;boundary=theboundary";
                r.Context.Response.SendChunked = true;
                for (int i = 0; i < frames; i++)
                {
                    DateTime t = from.AddSeconds((double)i / fps);
                    byte[] jpeg = cam.DrawFrame(t);
                    byte[] head = Encoding.ASCII.GetBytes("--theboundary\r\nContent-Type: image/jpeg\r\nContent-Length: " + jpeg.Length
                        + "\r\nPragma: " + t.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + ";" + (i % fps) + ";1\r\n\r\n");
                    r.Output.Write(head, 0, head.Length);
                    r.Output.Write(jpeg, 0, jpeg.Length);
                    r.Output.Write(new byte[] { 13, 10 }, 0, 2);
                }
                byte[] end = Encoding.ASCII.GetBytes("--theboundary\r\n\r\n");
                r.Output.Write(end, 0, end.Length);
                return;
            }
            if (cam.Codec == "acc")
            {
                // The frame times are the NVR's clock, written with time zone 0.
                var export = new StringBuilder("VELNERIO EXPORT\nSITE StandIn site\nTIMEZONE 0\nSTREAM VIDEO " + cam.Index + " " + cam.Name + "\n");
                for (int i = 0; i < frames; i++)
                    export.Append("FRAME " + from.AddSeconds((double)i / fps).ToString("yyyy-MM-ddTHH:mm:ss.ff", CultureInfo.InvariantCulture) + " K\n");
                r.Reply(Encoding.ASCII.GetBytes(export.ToString()), "application/octet-stream");
                return;
            }
            string clip = Path.Combine(Path.GetTempPath(), "nvr-" + Guid.NewGuid().ToString("N") + ".mp4");
            try
            {
                using (Process p = Process.Start(new ProcessStartInfo("ffmpeg", "-nostdin -v error -f image2pipe -c:v mjpeg -framerate " + fps
                    + " -i - -c:v mpeg4 -q:v 5 -f mp4 \"" + clip + "\"") { UseShellExecute = false, RedirectStandardInput = true }))
                {
                    for (int i = 0; i < frames; i++)
                    {
                        byte[] jpeg = cam.DrawFrame(from.AddSeconds((double)i / fps));
                        p.StandardInput.BaseStream.Write(jpeg, 0, jpeg.Length);
                    }
                    p.StandardInput.Close();
                    p.WaitForExit();
                    if (p.ExitCode != 0) { r.Fail(500, "FAILURE: encoder failed"); return; }
                }
                r.Reply(File.ReadAllBytes(clip), "video/mp4");
            }
            finally { File.Delete(clip); }
        }
    }
}
