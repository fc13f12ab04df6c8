// NvrStandIn: one camera of the stand-in NVR, its settings and the frames it draws.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace NvrStandIn
{
    public partial class NvrCamera
    {
        public readonly int Index;
        public string Name;
        public bool Ptz;
        public bool Recording = true;
        public bool MotionRecording;
        public bool LockedOut;
        public int FrameRate = 15;
        public int Resolution = 1;
        public int Width = 352, Height = 240;
        /// <summary>mjpeg or mpeg4 (the names 052's CodecType reads).</summary>
        public string Codec;
        public int Pan, Tilt, Zoom = 1;
        /// <summary>The continuous move under way ("" when stopped) and its speed.</summary>
        public string Moving = "";
        public int MoveSpeed = 50;
        public DateTime MoveStarted;
        public readonly Dictionary<int, int[]> Presets = new Dictionary<int, int[]>();
        /// <summary>Other settings by name (frame rates by kind, unique id, ...).</summary>
        public readonly Dictionary<string, string> Settings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public NvrCamera(int index)
        {
            Index = index;
            Name = "Camera " + (index + 1);
            Ptz = index % 2 == 0;
            Codec = index % 2 == 0 ? "mjpeg" : "mpeg4";
        }

        /// <summary>One step of camMove: LEFT/RIGHT/UP/DOWN turn by 10 degrees, ZIN/ZOUT zoom by one, ZOUT100 back to 1.</summary>
        public bool Step(string direction)
        {
            switch ((direction ?? "").ToUpperInvariant())
            {
                case "LEFT": Pan -= 10; break;
                case "RIGHT": Pan += 10; break;
                case "UP": Tilt += 10; break;
                case "DOWN": Tilt -= 10; break;
                case "ZIN": case "IN": Zoom++; break;
                case "ZOUT": case "OUT": Zoom = Math.Max(1, Zoom - 1); break;
                case "ZOUT100": Zoom = 1; break;
                default: return false;
            }
            return true;
        }

        /// <summary>Ends a continuous move: speed/10 degrees (or zoom steps) a second, at least one.</summary>
        public void StopMove()
        {
            if (Moving == "") return;
            int steps = Math.Max(1, (int)((DateTime.Now - MoveStarted).TotalSeconds * MoveSpeed / 10));
            switch (Moving)
            {
                case "left": Pan -= steps; break;
                case "right": Pan += steps; break;
                case "up": Tilt += steps; break;
                case "down": Tilt -= steps; break;
                default: for (int i = 0; i < steps; i++) Step(Moving); break;
            }
            Moving = "";
        }

        private static readonly object gdi = new object();

        /// <summary>The characters of the frames' text (printable ASCII) drawn once, white and yellow, from a font of GlyphEm
        /// pixels. GDI+ text under Mono goes through one font map for the whole process, which breaks when two threads use
        /// it at once (GLib's "corrupted double-linked list"); the program beside an in-process NVR draws its own text on
        /// its UI thread, so the NVR's threads put the text together from these pictures.</summary>
        private static readonly Dictionary<char, Bitmap> white = new Dictionary<char, Bitmap>(), yellow = new Dictionary<char, Bitmap>();
        private const float GlyphEm = 48;

        static NvrCamera()
        {
            using (var font = new Font(FontFamily.GenericSansSerif, GlyphEm, GraphicsUnit.Pixel))
            using (var format = new StringFormat(StringFormat.GenericTypographic) { FormatFlags = StringFormatFlags.MeasureTrailingSpaces })
            using (var probe = new Bitmap(1, 1))
            using (var measure = Graphics.FromImage(probe))
                for (char c = ' '; c <= '~'; c++)
                    foreach (var set in new[] { white, yellow })
                    {
                        var glyph = new Bitmap(Math.Max(1, (int)Math.Ceiling(measure.MeasureString(c.ToString(), font, PointF.Empty, format).Width)), font.Height);
                        using (var g = Graphics.FromImage(glyph))
                            g.DrawString(c.ToString(), font, set == white ? Brushes.White : Brushes.Yellow, 0, 0, format);
                        set[c] = glyph;
                    }
        }

        /// <summary>Draws text at (x, y) as a font of em pixels would, from the glyphs of one colour.</summary>
        private static void DrawText(Graphics g, string text, Dictionary<char, Bitmap> glyphs, float x, int y, float em)
        {
            foreach (char c in text)
            {
                Bitmap glyph;
                if (!glyphs.TryGetValue(c, out glyph)) glyph = glyphs['?'];
                float w = glyph.Width * em / GlyphEm;
                g.DrawImage(glyph, new Rectangle((int)x, y, (int)(x + w) - (int)x, (int)(glyph.Height * em / GlyphEm)));
                x += w;
            }
        }

        /// <summary>A JPEG frame of this camera at the given time: the name and time on a shade that moves with the seconds.</summary>
        public byte[] DrawFrame(DateTime time, int width = 0, int height = 0)
        {
            if (width <= 0) width = Width;
            if (height <= 0) height = Height;
            // The text is as large as a font of height / 16 points (at least 8) on a 96 dpi screen.
            float em = Math.Max(8, height / 16) * 96f / 72;
            lock (gdi)
                using (var bmp = new Bitmap(width, height))
                using (var g = Graphics.FromImage(bmp))
                using (var ms = new MemoryStream())
                {
                    g.Clear(Color.FromArgb(40 + Index * 40 % 160, 60, 90));
                    int x = (int)(time.TimeOfDay.TotalSeconds * 20 % width);
                    g.FillRectangle(Brushes.Orange, x, height / 2, width / 10, height / 10);
                    DrawMotion(g, time, width, height);
                    DrawText(g, Name + "  pan " + Pan + " tilt " + Tilt + " zoom " + Zoom, white, 4, 4, em);
                    int line = (int)(white[' '].Height * em / GlyphEm);
                    DrawText(g, time.ToString("yyyy-MM-dd HH:mm:ss.fff"), yellow, 4, height - line - 4, em);
                    bmp.Save(ms, ImageFormat.Jpeg);
                    return ms.ToArray();
                }
        }
    }
}
