// NvrStandIn: one camera of the stand-in NVR, its settings and the frames it draws.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace NvrStandIn
{
    public class NvrCamera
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
        public int Pan, Tilt, Zoom = 1;
        /// <summary>The continuous move under way ("" when stopped) and its speed.</summary>
        public string Moving = "";
        public int MoveSpeed = 50;
        public readonly Dictionary<int, int[]> Presets = new Dictionary<int, int[]>();
        /// <summary>Other settings by name (frame rates by kind, unique id, ...).</summary>
        public readonly Dictionary<string, string> Settings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public NvrCamera(int index)
        {
            Index = index;
            Name = "Camera " + (index + 1);
            Ptz = index % 2 == 0;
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
                    g.DrawString(Name + "  pan " + Pan + " tilt " + Tilt + " zoom " + Zoom, font, Brushes.White, 4, 4);
                    g.DrawString(time.ToString("yyyy-MM-dd HH:mm:ss.fff"), font, Brushes.Yellow, 4, height - font.Height - 4);
                    bmp.Save(ms, ImageFormat.Jpeg);
                    return ms.ToArray();
                }
        }
    }
}
