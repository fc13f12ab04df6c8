using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;

namespace CSharp.Tests
{
    /// <summary>What the X server shows, read through an X connection of its own: a read through the program's own
    /// connection (Mono's CopyFromScreen, or any call that waits for the server) would first send the drawing that
    /// connection still holds back.</summary>
    public static class XScreen
    {
        [DllImport("libX11.so.6")] private static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11.so.6")] private static extern IntPtr XDefaultRootWindow(IntPtr display);
        [DllImport("libX11.so.6")] private static extern IntPtr XGetImage(IntPtr display, IntPtr drawable, int x, int y, uint width, uint height, UIntPtr planes, int format);
        [DllImport("libX11.so.6")] private static extern UIntPtr XGetPixel(IntPtr image, int x, int y);
        [DllImport("libX11.so.6")] private static extern int XDestroyImage(IntPtr image);
        [DllImport("libX11.so.6")] private static extern int XCloseDisplay(IntPtr display);

        /// <summary>One pixel in 4 each way of a rectangle of the screen.</summary>
        public static ulong[] Pixels(Rectangle r)
        {
            IntPtr display = XOpenDisplay(IntPtr.Zero);
            try
            {
                IntPtr image = XGetImage(display, XDefaultRootWindow(display), r.X, r.Y, (uint)r.Width, (uint)r.Height, new UIntPtr(ulong.MaxValue), 2);
                var pixels = new List<ulong>();
                for (int y = 0; y < r.Height; y += 4)
                    for (int x = 0; x < r.Width; x += 4) pixels.Add((ulong)XGetPixel(image, x, y));
                XDestroyImage(image);
                return pixels.ToArray();
            }
            finally { XCloseDisplay(display); }
        }
    }
}
