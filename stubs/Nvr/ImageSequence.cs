// NvrStandIn: recorded MJPEG playback (what 049's PelreTec asks for). /vz-cgi/imageSequenceSearch answers a
// camera's recording from startSec to endSec (inclusive; an endSec below startSec runs on into the next minute)
// as a multipart JPEG stream: one part a frame with Content-Length and Pragma "time;sequence;copies" (the
// sequence is the frame's place in its second), ended by "--theboundary". The frames are drawn by
// NvrCamera.DrawFrame with the camera and the time on them, at the camera's rate or fpsLimit if lower,
// downsampled to downsampleWidth when downsample=1, and cut to what is recorded (RecordedSince to Now).
using System;
using System.Globalization;
using System.Text;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        [Cgi("/vz-cgi/imageSequenceSearch")]
        void ImageSequenceSearch(NvrRequest r)
        {
            NvrCamera cam = r.Camera;
            if (cam == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            DateTime minute;
            try { minute = new DateTime(r.Int("year", 0), r.Int("month", 0), r.Int("day", 0), r.Int("hour", 0), r.Int("minute", 0), 0); }
            catch (ArgumentException) { r.Fail(400, "FAILURE: bad date"); return; }
            int startSec = r.Int("startSec", 0), endSec = r.Int("endSec", 59);
            if (startSec < 0 || startSec > 59 || endSec < 0 || endSec > 59) { r.Fail(400, "FAILURE: bad seconds"); return; }
            if (endSec < startSec) endSec += 60;
            DateTime from = minute.AddSeconds(startSec), to = minute.AddSeconds(endSec + 1);
            DateTime since = new DateTime((RecordedSince.Ticks + TimeSpan.TicksPerSecond - 1) / TimeSpan.TicksPerSecond * TimeSpan.TicksPerSecond);
            if (from < since) from = since;
            DateTime now = Now;
            DateTime upTo = new DateTime(now.Ticks / TimeSpan.TicksPerSecond * TimeSpan.TicksPerSecond);
            if (to > upTo) to = upTo;
            if (from >= to) { r.Fail(404, "FAILURE: no recording"); return; }
            int fps = r.Int("fpsLimit", 0);
            if (fps <= 0 || fps > cam.FrameRate) fps = cam.FrameRate;
            int width = r.Int("downsample", 0) == 1 ? r.Int("downsampleWidth", cam.Width) : cam.Width;
            int height = cam.Height * width / cam.Width;

            r.Context.Response.ContentType = "multipart/x-mixed-replace;boundary=theboundary";
            r.Context.Response.SendChunked = true;
            for (DateTime second = from; second < to; second = second.AddSeconds(1))
                for (int i = 0; i < fps; i++)
                {
                    byte[] jpeg;
                    lock (cam) jpeg = cam.DrawFrame(second.AddSeconds((double)i / fps), width, height);
                    byte[] head = Encoding.ASCII.GetBytes("--theboundary\r\nContent-Type: image/jpeg\r\nContent-Length: " + jpeg.Length
                        + "\r\nPragma: " + second.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + ";" + i + ";1\r\n\r\n");
                    r.Output.Write(head, 0, head.Length);
                    r.Output.Write(jpeg, 0, jpeg.Length);
                    r.Output.Write(new byte[] { 13, 10 }, 0, 2);
                }
            byte[] end = Encoding.ASCII.GetBytes("--theboundary\r\n\r\n");
            r.Output.Write(end, 0, end.Length);
        }
    }
}
