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

        /// <summary>A JPEG frame of this camera at the given time: the name and time on a shade that moves with the seconds.</summary>
        public byte[] DrawFrame(DateTime time, int width = 0, int height = 0)
        {
            if (width <= 0) width = Width;
            if (height <= 0) height = Height;
            lock (gdi)
                using (var bmp = new Bitmap(width, height))
                using (var g = Graphics.FromImage(bmp))
                using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(8, height / 16)))
                using (var ms = new MemoryStream())
                {
                    g.Clear(Color.FromArgb(40 + Index * 40 % 160, 60, 90));
                    int x = (int)(time.TimeOfDay.TotalSeconds * 20 % width);
                    g.FillRectangle(Brushes.Orange, x, height / 2, width / 10, height / 10);
                    DrawMotion(g, time, width, height);
                    g.DrawString(Name + "  pan " + Pan + " tilt " + Tilt + " zoom " + Zoom, font, Brushes.White, 4, 4);
                    g.DrawString(time.ToString("yyyy-MM-dd HH:mm:ss.fff"), font, Brushes.Yellow, 4, height - font.Height - 4);
                    bmp.Save(ms, ImageFormat.Jpeg);
                    return ms.ToArray();
                }
        }
    }
}
