// AxVelnerioVideoCtrl: stand-in for the ACC live-video ActiveX control "VelnerioVideoCtrl" (the NvrVideo OCX),
// a renderer outside the project that Mono's AxHost can't show. It is a Control, not an AxHost, compiled into
// AxInterop.NVRVIDEOLib, with the members that 003 BelmeTra and the event multicaster use. AddCamera plays the
// camera's live RTSP stream from the NVR (the stand-in NVR serves it, stubs/Nvr/Rtsp.cs), decoded by Debian's
// ffmpeg to BGR24 pictures read from its pipe, and draws each picture in the window position with the virtual
// monitor text over it. A stream that brought pictures and ends without RemoveAllCameras raises
// OnUnexpectedDroppedConnection (an attempt that brings none is no dropped connection), and the control then
// retries each second, raising OnCameraRetry before each attempt. A click selects the pane
// (OnPaneSelect), text dropped on it raises OnIncidentDrop, and its handle raises OnCreated and OnDestroyed; the
// events go through AxVelnerioVideoCtrlEventMulticaster as the control's connection point would. DirectDraw,
// EnableRtClickMenu, ShowOverlay, KeepAlive and SetMode are kept as set and change nothing here.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace AxNVRVIDEOLib
{
    /// <summary>
    /// Plays one live stream at a time, kept apart from older ones by a generation counter under
    /// the sync lock: AddCamera calls RemoveAllCameras, which increments generation and kills the
    /// running ffmpeg, and then hands the new generation to Connect, whose ffmpeg process feeds a
    /// background Read thread. Connect and Read compare their own generation with the current one
    /// under the lock and return once the two differ, so an old thread can neither set the picture
    /// nor reconnect after a later AddCamera or RemoveAllCameras. Read builds each 320×240 BGR24
    /// frame (230,400 bytes) into a new bitmap and only swaps the picture reference. Repaint posts
    /// Invalidate to the UI thread, and OnPaint copies the picture, text and window under the lock
    /// before drawing, stretching into the client area while the window is empty. Events raised
    /// from the reader thread go through OnUiThread, while mouse, drag and handle events are raised
    /// on the UI thread itself.
    /// </summary>
    public class AxVelnerioVideoCtrl : Control, ISupportInitialize
    {
        private const int PictureWidth = 320, PictureHeight = 240;

        private readonly AxVelnerioVideoCtrlEventMulticaster eventMulticaster;
        private readonly object sync = new object();
        private Process ffmpeg;
        private Bitmap picture;
        private string url, monitorText;
        private int port, generation;
        private Rectangle window = Rectangle.Empty;

        public AxVelnerioVideoCtrl()
        {
            eventMulticaster = new AxVelnerioVideoCtrlEventMulticaster(this);
            BackColor = Color.Black;
            ForeColor = Color.White;
            AllowDrop = true;
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
        }

        /// <summary>
        /// A plain property in this stub: the value is kept and never read, whereas AxHost applies
        /// the persisted state it is set to onto the ActiveX control.
        /// </summary>
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public int DirectDraw { get; set; }
        public int EnableRtClickMenu { get; set; }
        public int ShowOverlay { get; set; }
        public int KeepAlive { get; set; }
        public void SetMode(short sMode) { }

        /// <summary>Starts the live stream of the URL in the pane's rectangle (sLeft, sTop, sWidth, sHeight). The
        /// last three arguments' meaning is not known from the callers; they are kept and unused.</summary>
        public void AddCamera(string bstrURL, int lPort, short sLeft, short sTop, short sWidth, short sHeight, short s7, short s8, short s9)
        {
            RemoveAllCameras();
            lock (sync)
            {
                url = bstrURL;
                port = lPort;
                window = new Rectangle(sLeft, sTop, sWidth, sHeight);
            }
            Connect(generation);
        }

        /// <summary>Stops every stream and clears the picture.</summary>
        public void RemoveAllCameras()
        {
            Process p;
            lock (sync)
            {
                generation++;
                p = ffmpeg;
                ffmpeg = null;
                url = null;
                picture = null;
                monitorText = null;
            }
            if (p != null) try { p.Kill(); } catch (InvalidOperationException) { }
            Repaint();
        }

        /// <summary>The text shown over the pane's picture.</summary>
        public void SetVirtualMonitorText(short sPane, string bstrText)
        {
            lock (sync) monitorText = bstrText;
            Repaint();
        }

        public void SetWindowPosition(short sLeft, short sTop, short sWidth, short sHeight)
        {
            lock (sync) window = new Rectangle(sLeft, sTop, sWidth, sHeight);
            Repaint();
        }

        /// <summary>The OCX's own method: it lays the pane out again in the control's size.</summary>
        public new void Resize()
        {
            lock (sync) window = Rectangle.Empty;
            Repaint();
        }

        private void Connect(int started)
        {
            string source;
            lock (sync)
            {
                if (started != generation || url == null) return;
                source = url;
            }
            Process p = new Process
            {
                StartInfo = new ProcessStartInfo("ffmpeg", "-nostdin -hide_banner -nostats -v error -rtsp_transport udp -i \"" + source +
                    "\" -an -sn -dn -vf scale=" + PictureWidth + ":" + PictureHeight + " -f rawvideo -pix_fmt bgr24 pipe:1")
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }
            };
            p.Start();
            p.ErrorDataReceived += (s, e) => { };
            p.BeginErrorReadLine();
            lock (sync)
            {
                if (started != generation) { try { p.Kill(); } catch (InvalidOperationException) { } return; }
                ffmpeg = p;
            }
            new Thread(() => Read(p, started)) { IsBackground = true, Name = "AxVelnerioVideoCtrl" }.Start();
        }

        /// <summary>Reads ffmpeg's pictures until the stream ends; an end that no RemoveAllCameras asked for, of a
        /// stream that brought pictures, is a dropped connection; the control retries after a second.</summary>
        private void Read(Process p, int started)
        {
            Stream output = p.StandardOutput.BaseStream;
            byte[] buffer = new byte[PictureWidth * PictureHeight * 3];
            bool played = false;
            try
            {
                while (true)
                {
                    for (int got = 0, n; got < buffer.Length; got += n)
                        if ((n = output.Read(buffer, got, buffer.Length - got)) <= 0) throw new EndOfStreamException();
                    Bitmap bm = new Bitmap(PictureWidth, PictureHeight, PixelFormat.Format24bppRgb);
                    BitmapData data = bm.LockBits(new Rectangle(0, 0, PictureWidth, PictureHeight), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
                    for (int y = 0; y < PictureHeight; y++)
                        Marshal.Copy(buffer, y * PictureWidth * 3, data.Scan0 + y * data.Stride, PictureWidth * 3);
                    bm.UnlockBits(data);
                    lock (sync)
                    {
                        if (started != generation) return;
                        picture = bm;
                    }
                    played = true;
                    Repaint();
                }
            }
            catch (Exception) { }
            string droppedUrl;
            int droppedPort;
            lock (sync)
            {
                if (started != generation) return;
                ffmpeg = null;
                droppedUrl = url;
                droppedPort = port;
            }
            if (played) OnUiThread(() => eventMulticaster.OnUnexpectedDroppedConnection(droppedUrl));
            Thread.Sleep(1000);
            lock (sync) if (started != generation) return;
            OnUiThread(() => eventMulticaster.OnCameraRetry(droppedUrl, droppedPort, 0, 0));
            Connect(started);
        }

        private void OnUiThread(MethodInvoker call)
        {
            if (IsHandleCreated && InvokeRequired)
            {
                try { Invoke(call); } catch (ObjectDisposedException) { } catch (InvalidOperationException) { }
            }
            else call();
        }

        private void Repaint()
        {
            if (!IsHandleCreated) return;
            if (InvokeRequired)
            {
                try { BeginInvoke((MethodInvoker)Invalidate); } catch (InvalidOperationException) { }
            }
            else Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Bitmap bm;
            string text;
            Rectangle r;
            lock (sync) { bm = picture; text = monitorText; r = window.IsEmpty ? ClientRectangle : window; }
            if (bm != null) e.Graphics.DrawImage(bm, r);
            if (!string.IsNullOrEmpty(text))
                using (Brush b = new SolidBrush(ForeColor)) e.Graphics.DrawString(text, Font, b, r.Left + 4, r.Top + 4);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            eventMulticaster.OnCreated();
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            eventMulticaster.OnDestroyed();
            base.OnHandleDestroyed(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left) eventMulticaster.OnPaneSelect(0, 0);
            else if (e.Button == MouseButtons.Right && EnableRtClickMenu != 0) eventMulticaster.OnRBClick(0, (short)e.X, (short)e.Y);
        }

        protected override void OnDragEnter(DragEventArgs e)
        {
            base.OnDragEnter(e);
            if (e.Data.GetDataPresent(DataFormats.Text)) e.Effect = DragDropEffects.Copy;
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
            string text = e.Data.GetData(DataFormats.Text) as string;
            if (text != null) eventMulticaster.OnIncidentDrop(text, 0, 0);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) RemoveAllCameras();
            base.Dispose(disposing);
        }

        public event _INvrVideoCtrlEvents_OnPaneSelectEventHandler OnPaneSelect;
        public event _INvrVideoCtrlEvents_OnCameraDropEventHandler OnCameraDrop;
        public event _INvrVideoCtrlEvents_OnRBClickEventHandler OnRBClick;
        public event EventHandler OnCreated;
        public event EventHandler OnDestroyed;
        public event _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler OnUnexpectedDroppedConnection;
        public event _INvrVideoCtrlEvents_OnCameraControlSessionEventHandler OnCameraControlSession;
        public event _INvrVideoCtrlEvents_OnQueryFeatureListEventHandler OnQueryFeatureList;
        public event _INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler OnQueryQuickViewList;
        public event _INvrVideoCtrlEvents_OnQueryPatternListEventHandler OnQueryPatternList;
        public event _INvrVideoCtrlEvents_OnFullScreenEventHandler OnFullScreen;
        public event _INvrVideoCtrlEvents_OnIncidentDropEventHandler OnIncidentDrop;
        public event _INvrVideoCtrlEvents_OnZoomEventHandler OnZoom;
        public event _INvrVideoCtrlEvents_OnCameraInfoEventHandler OnCameraInfo;
        public event _INvrVideoCtrlEvents_OnCameraRetryEventHandler OnCameraRetry;
        public event _INvrVideoCtrlEvents_OnModeChangeEventHandler OnModeChange;
        public event _INvrVideoCtrlEvents_OnCameraControlSession2EventHandler OnCameraControlSession2;

        internal void RaiseOnOnPaneSelect(object sender, _INvrVideoCtrlEvents_OnPaneSelectEvent e) { if (OnPaneSelect != null) OnPaneSelect(sender, e); }
        internal void RaiseOnOnCameraDrop(object sender, _INvrVideoCtrlEvents_OnCameraDropEvent e) { if (OnCameraDrop != null) OnCameraDrop(sender, e); }
        internal void RaiseOnOnRBClick(object sender, _INvrVideoCtrlEvents_OnRBClickEvent e) { if (OnRBClick != null) OnRBClick(sender, e); }
        internal void RaiseOnOnCreated(object sender, EventArgs e) { if (OnCreated != null) OnCreated(sender, e); }
        internal void RaiseOnOnDestroyed(object sender, EventArgs e) { if (OnDestroyed != null) OnDestroyed(sender, e); }
        internal void RaiseOnOnUnexpectedDroppedConnection(object sender, _INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEvent e) { if (OnUnexpectedDroppedConnection != null) OnUnexpectedDroppedConnection(sender, e); }
        internal void RaiseOnOnCameraControlSession(object sender, _INvrVideoCtrlEvents_OnCameraControlSessionEvent e) { if (OnCameraControlSession != null) OnCameraControlSession(sender, e); }
        internal void RaiseOnOnQueryFeatureList(object sender, _INvrVideoCtrlEvents_OnQueryFeatureListEvent e) { if (OnQueryFeatureList != null) OnQueryFeatureList(sender, e); }
        internal void RaiseOnOnQueryQuickViewList(object sender, _INvrVideoCtrlEvents_OnQueryQuickViewListEvent e) { if (OnQueryQuickViewList != null) OnQueryQuickViewList(sender, e); }
        internal void RaiseOnOnQueryPatternList(object sender, _INvrVideoCtrlEvents_OnQueryPatternListEvent e) { if (OnQueryPatternList != null) OnQueryPatternList(sender, e); }
        internal void RaiseOnOnFullScreen(object sender, _INvrVideoCtrlEvents_OnFullScreenEvent e) { if (OnFullScreen != null) OnFullScreen(sender, e); }
        internal void RaiseOnOnIncidentDrop(object sender, _INvrVideoCtrlEvents_OnIncidentDropEvent e) { if (OnIncidentDrop != null) OnIncidentDrop(sender, e); }
        internal void RaiseOnOnZoom(object sender, _INvrVideoCtrlEvents_OnZoomEvent e) { if (OnZoom != null) OnZoom(sender, e); }
        internal void RaiseOnOnCameraInfo(object sender, _INvrVideoCtrlEvents_OnCameraInfoEvent e) { if (OnCameraInfo != null) OnCameraInfo(sender, e); }
        internal void RaiseOnOnCameraRetry(object sender, _INvrVideoCtrlEvents_OnCameraRetryEvent e) { if (OnCameraRetry != null) OnCameraRetry(sender, e); }
        internal void RaiseOnOnModeChange(object sender, _INvrVideoCtrlEvents_OnModeChangeEvent e) { if (OnModeChange != null) OnModeChange(sender, e); }
        internal void RaiseOnOnCameraControlSession2(object sender, _INvrVideoCtrlEvents_OnCameraControlSession2Event e) { if (OnCameraControlSession2 != null) OnCameraControlSession2(sender, e); }
    }
}
