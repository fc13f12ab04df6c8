// NvrStandIn: motion in the recording, for the searches of 039's AdvSearchCtrl (047's QuickSearch). During each of
// a camera's MotionSpans its frames show a white square moving across the right quarter, from a sixth to under
// half of the height down (on a 320x240 search frame: the grid cells of columns 12-15, rows 2-3 from the top).
// Elsewhere that part of the frame stays still.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace NvrStandIn
{
    public partial class NvrCamera
    {
        /// <summary>The spans (from, to) of NVR time in which the frames show motion.</summary>
        public readonly List<KeyValuePair<DateTime, DateTime>> MotionSpans = new List<KeyValuePair<DateTime, DateTime>>();

        private void DrawMotion(Graphics g, DateTime time, int width, int height)
        {
            lock (MotionSpans)
                if (!MotionSpans.Exists(s => time >= s.Key && time < s.Value)) return;
            int side = height / 8, room = width / 4 - side;
            g.FillRectangle(Brushes.White, width - width / 4 + (int)(time.TimeOfDay.TotalSeconds * 70) % room, height / 6, side, side);
        }
    }
}
