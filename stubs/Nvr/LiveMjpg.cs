// NvrStandIn: the live MJPEG stream (livemjpg) that 046's MivibexMJPGControl and 026's getLiveJpegImage read.
// One JPEG part a frame, drawn by NvrCamera.DrawFrame with the camera and the NVR's time on it, at viewFR
// frames a second (the camera's rate when none is asked), until killLiveMjpg takes the stream's UID away, the client goes or the NVR goes down.
using System;
using System.Text;
using System.Threading;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        /// <summary>livemjpg?camIndex=&amp;viewFR=&amp;UID=[&amp;downsample=1&amp;downsampleWidth=]: multipart/x-mixed-replace,
        /// each part "--myboundary", Content-Type and Content-Length headers, the JPEG and a CRLF.</summary>
        [Cgi("/vz-cgi/livemjpg")]
        void LiveMjpg(NvrRequest r)
        {
            var c = r.Camera;
            if (c == null) { r.Fail(404, "FAILURE: no such camera"); return; }
            string uid = r.Query("UID") ?? Guid.NewGuid().ToString("N");
            int fps = r.Int("viewFR", 0) > 0 ? Math.Min(30, r.Int("viewFR", 0)) : Math.Max(1, c.FrameRate);
            int width = r.Int("downsample", 0) == 1 ? r.Int("downsampleWidth", c.Width) : c.Width;
            int height = c.Height * width / c.Width;
            LiveUids[uid] = DateTime.Now;
            r.Context.Response.ContentType = "multipart/x-mixed-replace; boundary=myboundary";
            r.Context.Response.SendChunked = true;
            try
            {
                while (LiveUids.ContainsKey(uid) && !IsDown)
                {
                    byte[] jpeg;
                    lock (c) jpeg = c.DrawFrame(Now, width, height);
                    var head = Encoding.ASCII.GetBytes("--myboundary\r\nContent-Type: image/jpeg\r\nContent-Length: " + jpeg.Length + "\r\n\r\n");
                    r.Output.Write(head, 0, head.Length);
                    r.Output.Write(jpeg, 0, jpeg.Length);
                    r.Output.Write(new byte[] { 13, 10 }, 0, 2);
                    r.Output.Flush();
                    Thread.Sleep(1000 / fps);
                }
            }
            catch (Exception) { }   // the client went away
            finally { DateTime t; LiveUids.TryRemove(uid, out t); }
        }
    }
}
