// NvrStandIn: the CGI that 002's ADMpegVideo sends for optical PTZ beyond those of the other files.
// /vz-cgi/zoomToFit?camIndex=&x1=&y1=&x2=&y2=&frameWidth=&frameHeight=: the PTZ camera turns to the centre of the
// rectangle dragged on its picture (pan and tilt by the centre's offset, in percent of the frame) and zooms in by
// the share of the frame's width that the rectangle leaves out.
namespace NvrStandIn
{
    public partial class NvrServer
    {
        [Cgi("/vz-cgi/zoomToFit")]
        void ZoomToFit(NvrRequest r)
        {
            var c = r.Camera;
            if (c == null || !c.Ptz) { r.Fail(404, "FAILURE: no PTZ camera"); return; }
            int w = r.Int("frameWidth", 0), h = r.Int("frameHeight", 0);
            int x1 = r.Int("x1", 0), y1 = r.Int("y1", 0), x2 = r.Int("x2", 0), y2 = r.Int("y2", 0);
            if (w <= 0 || h <= 0 || x2 <= x1 || y2 <= y1) { r.Fail(400, "FAILURE: bad rectangle"); return; }
            lock (c)
            {
                c.Pan += ((x1 + x2) / 2 - w / 2) * 100 / w;
                c.Tilt -= ((y1 + y2) / 2 - h / 2) * 100 / h;
                c.Zoom = c.Zoom * w / (x2 - x1);
            }
            r.Reply("TRUE");
        }
    }
}
