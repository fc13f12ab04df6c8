// AxVelnerioPlayerUI: stand-in for the ACC player ActiveX control "VelnerioPlayerUI" (the NvrPlayerUI OCX), a
// renderer outside the project that Mono's AxHost can't show. It is a Control, not an AxHost, compiled into
// AxInterop.NVRPLAYERUILib, with the members that 023 ACCPlaybackUIWrapperCtrl and the event multicaster use.
// It plays an export in the stand-in export format of stubs/ComStandIns, read through the VDB stream reader
// (MelroVik's VelnerioVDBStreamImpClass, so the COM stand-ins must be registered): the frames of its first video
// stream at their own pace times the speed, forward or in reverse (speed n: every n-th frame, n times as fast),
// drawing each frame's camera and time, and raising the events through AxVelnerioPlayerUIEventMulticaster as
// the control's connection point would. Image tools, the control's own buttons, DirectDraw and the window
// position are kept as set and do nothing.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using MelroVik;
using ValroRix;

namespace AxNVRPLAYERUILib
{
    public class AxVelnerioPlayerUI : Control, ISupportInitialize
    {
        private class Frame { public DateTime Time; public byte Hundredths; public short Camera; public bool Key; public int NvrTime; }

        private readonly AxVelnerioPlayerUIEventMulticaster eventMulticaster;
        private readonly Timer timer = new Timer();
        private List<Frame> frames;
        private string fileName, streamName;
        private short stream;
        private int current = -1, speed, step, callbackRate, generation;
        private short state;
        private bool cleared = true;

        public AxVelnerioPlayerUI()
        {
            eventMulticaster = new AxVelnerioPlayerUIEventMulticaster(this);
            BackColor = Color.Black;
            ForeColor = Color.White;
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
            timer.Tick += (s, e) => NextFrame();
        }

        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>0 with no file open, 1 stopped or paused on a file, 2 playing.</summary>
        public short CurrentState { get { return state; } }
        public int EnableControls { get; set; }
        public int EnableFileDrop { get; set; }
        public int UseDirectDraw { get; set; }
        public int ShowOverlay { get; set; }

        /// <summary>The speed code: negative plays in reverse, 0 and 1 at the recorded pace, n at n times it.</summary>
        public int Speed { get { return speed; } set { speed = value; } }

        /// <summary>0 no position events, 1 one each frame shown, 2 one each key frame shown.</summary>
        public void SetPositionCallbackRate(int rate) { callbackRate = rate; }
        public void SetWindowPosition(int left, int top, int width, int height) { }
        public void ShowImageTools() { }
        public void MultiCamImageTools(int camera) { }
        public new void Resize() { Invalidate(); }

        /// <summary>Opens the export (waiting up to waitMs for it to appear) and plays it from its first frame, or
        /// from its last at a negative speed.</summary>
        public void PlayFileAtSpeed(string file, int playSpeed, int waitMs)
        {
            if (Marshalled(() => PlayFileAtSpeed(file, playSpeed, waitMs))) return;
            for (DateTime until = DateTime.Now.AddMilliseconds(waitMs); !System.IO.File.Exists(file) && DateTime.Now < until;)
                System.Threading.Thread.Sleep(50);
            Exit();
            frames = Read(file);
            fileName = file;
            speed = playSpeed;
            current = speed < 0 ? frames.Count : -1;
            Play();
        }

        public void Play()
        {
            if (Marshalled(Play)) return;
            if (frames == null) return;
            state = 2;
            Schedule(1);
        }

        public void Stop()
        {
            if (Marshalled(Stop)) return;
            generation++;
            timer.Stop();
            if (frames != null) state = 1;
        }

        public void PlayNextFrame() { StepTo(1); }
        public void PlayPreviousFrame() { StepTo(-1); }

        public void ClearVideoDisplay()
        {
            if (Marshalled(ClearVideoDisplay)) return;
            cleared = true;
            Invalidate();
        }

        public void Exit()
        {
            if (Marshalled(Exit)) return;
            Stop();
            frames = null;
            fileName = null;
            current = -1;
            state = 0;
        }

        public void ExitFile(string file)
        {
            if (string.Equals(file, fileName, StringComparison.OrdinalIgnoreCase)) Exit();
        }

        private List<Frame> Read(string file)
        {
            var reader = new VelnerioVDBStreamImpClass();
            var read = new List<Frame>();
            try
            {
                reader.OpenFromFile(file);
                if (reader.GetNumStreams((int)VDBStreamTypes.eVDBVideoStream) == 0) throw new InvalidOperationException("No video stream in " + file);
                var info = new VelnerioVDBStreamInfoClass();
                reader.GetStreamInfo(0, (int)VDBStreamTypes.eVDBVideoStream, info);
                stream = info.Stream;
                reader.GetName(stream, (int)VDBStreamTypes.eVDBVideoStream, ref streamName);
                var pos = new VelnerioVDBPositionClass();
                pos.SetPosition(-1, (int)VDBStreamTypes.eVDBVideoStream, info.Stream, 0, 0);
                reader.GetFirstPos(pos);
                var image = new VelnerioVDBImageInfoClass();
                while (true)
                {
                    pos.GetPosition(out _, out _, out _, out _, out int frame);
                    // IncrementPos stays on the last frame.
                    if (frame < read.Count) break;
                    reader.GetInfo(pos, image);
                    image.GetInfo(out short camera, out _, out int time, out short hundredths, out int zone, out short key);
                    read.Add(new Frame
                    {
                        Time = new DateTime(1970, 1, 1).AddSeconds(time & 0x7fffffff).AddMinutes(zone < 0 ? 0 : zone).AddMilliseconds(hundredths * 10),
                        Hundredths = (byte)hundredths, Camera = camera, Key = key != 0, NvrTime = time
                    });
                    reader.IncrementPos(pos);
                }
            }
            finally { reader.Close(); }
            return read;
        }

        /// <summary>A call from another thread runs on the control's thread, as COM runs calls in the control's apartment.</summary>
        private bool Marshalled(Action call)
        {
            if (!InvokeRequired) return false;
            Invoke(call);
            return true;
        }

        private void StepTo(int direction)
        {
            if (Marshalled(() => StepTo(direction))) return;
            if (frames == null) return;
            step = direction;
            Schedule(1);
        }

        private void Schedule(int ms)
        {
            timer.Interval = Math.Max(1, Math.Min(1000, ms));
            timer.Start();
        }

        /// <summary>Shows the next frame of a step or of the playback and raises its events; a handler may stop,
        /// exit or open another file, and the playback goes on only when none did.</summary>
        private void NextFrame()
        {
            timer.Stop();
            if (frames == null || frames.Count == 0) return;
            int factor = Math.Max(1, Math.Abs(speed)), direction = step != 0 ? step : speed < 0 ? -1 : 1;
            bool stepping = step != 0;
            step = 0;
            int next = current < 0 || current >= frames.Count ? (direction < 0 ? frames.Count - 1 : 0)
                : Math.Max(0, Math.Min(frames.Count - 1, current + direction * (stepping ? 1 : factor)));
            if (next == current)
            {
                if (!stepping) state = 1;
                return;
            }
            int shown = ++generation;
            current = next;
            Frame f = frames[current];
            cleared = false;
            Invalidate();
            eventMulticaster.OnFrameDetails(0, stream, current, frames.Count, f.Time, f.Hundredths, f.Time.ToString("yyyy-MM-dd HH:mm:ss.ff", CultureInfo.InvariantCulture),
                (short)speed, (short)factor, (short)(f.Key ? 1 : 0));
            if (shown == generation && (callbackRate == 1 || callbackRate == 2 && f.Key))
            {
                var pos = new VelnerioVDBPositionClass();
                pos.SetPosition(-1, (int)VDBStreamTypes.eVDBVideoStream, stream, f.NvrTime, current);
                eventMulticaster.OnVDBPlayPostion(pos);
            }
            if (shown == generation && state == 2 && !stepping)
            {
                // The next frame is due after the gap to it divided by the speed factor.
                int after = Math.Max(0, Math.Min(frames.Count - 1, current + (speed < 0 ? -factor : factor)));
                Schedule((int)Math.Abs((frames[after].Time - f.Time).TotalMilliseconds) / factor);
            }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            eventMulticaster.OnPlayerInitialized();
        }

        /// <summary>A click selects the one pane, showing the camera of the frame on it.</summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            short camera = frames != null && current >= 0 && current < frames.Count ? frames[current].Camera : (short)0;
            eventMulticaster.OnPaneSelect(0, camera);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (cleared || frames == null || current < 0 || current >= frames.Count) return;
            Frame f = frames[current];
            string text = f.Time.ToString("yyyy-MM-dd HH:mm:ss.ff", CultureInfo.InvariantCulture);
            if (ShowOverlay != 0) text = streamName + " (camera " + f.Camera + ")\n" + text;
            TextRenderer.DrawText(e.Graphics, text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) timer.Dispose();
            base.Dispose(disposing);
        }

        public event _IVelnerioPlayerUIEvents_OnHelpContextEventHandler OnHelpContext;
        public event _IVelnerioPlayerUIEvents_OnPlayPositionEventHandler OnPlayPosition;
        public event _IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler OnVDBPlayPostion;
        public event EventHandler OnRButtonUp;
        public event EventHandler OnPlayerInitialized;
        public event _IVelnerioPlayerUIEvents_OnTextButtonEventHandler OnTextButton;
        public event _IVelnerioPlayerUIEvents_OnFullScreenEventHandler OnFullScreen;
        public event _IVelnerioPlayerUIEvents_OnRButtonClickEventHandler OnRButtonClick;
        public event _IVelnerioPlayerUIEvents_OnPaneSelectEventHandler OnPaneSelect;
        public event _IVelnerioPlayerUIEvents_OnDropCameraEventHandler OnDropCamera;
        public event _IVelnerioPlayerUIEvents_OnAudioButtonEventHandler OnAudioButton;
        public event _IVelnerioPlayerUIEvents_OnTextIconEventHandler OnTextIcon;
        public event _IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler OnVDBPlayPosition2;
        public event _IVelnerioPlayerUIEvents_OnZoomEventHandler OnZoom;
        public event _IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler OnDropLiveCamera;
        public event _IVelnerioPlayerUIEvents_OnMouseActionEventHandler OnMouseAction;
        public event _IVelnerioPlayerUIEvents_OnMouseActivateEventHandler OnMouseActivate;
        public event _IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler OnFrameDetails;
        public event _IVelnerioPlayerUIEvents_OnPlayListEventHandler OnPlayList;

        internal void RaiseOnOnHelpContext(object sender, _IVelnerioPlayerUIEvents_OnHelpContextEvent e) { OnHelpContext?.Invoke(sender, e); }
        internal void RaiseOnOnPlayPosition(object sender, _IVelnerioPlayerUIEvents_OnPlayPositionEvent e) { OnPlayPosition?.Invoke(sender, e); }
        internal void RaiseOnOnVDBPlayPostion(object sender, _IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent e) { OnVDBPlayPostion?.Invoke(sender, e); }
        internal void RaiseOnOnRButtonUp(object sender, EventArgs e) { OnRButtonUp?.Invoke(sender, e); }
        internal void RaiseOnOnPlayerInitialized(object sender, EventArgs e) { OnPlayerInitialized?.Invoke(sender, e); }
        internal void RaiseOnOnTextButton(object sender, _IVelnerioPlayerUIEvents_OnTextButtonEvent e) { OnTextButton?.Invoke(sender, e); }
        internal void RaiseOnOnFullScreen(object sender, _IVelnerioPlayerUIEvents_OnFullScreenEvent e) { OnFullScreen?.Invoke(sender, e); }
        internal void RaiseOnOnRButtonClick(object sender, _IVelnerioPlayerUIEvents_OnRButtonClickEvent e) { OnRButtonClick?.Invoke(sender, e); }
        internal void RaiseOnOnPaneSelect(object sender, _IVelnerioPlayerUIEvents_OnPaneSelectEvent e) { OnPaneSelect?.Invoke(sender, e); }
        internal void RaiseOnOnDropCamera(object sender, _IVelnerioPlayerUIEvents_OnDropCameraEvent e) { OnDropCamera?.Invoke(sender, e); }
        internal void RaiseOnOnAudioButton(object sender, _IVelnerioPlayerUIEvents_OnAudioButtonEvent e) { OnAudioButton?.Invoke(sender, e); }
        internal void RaiseOnOnTextIcon(object sender, _IVelnerioPlayerUIEvents_OnTextIconEvent e) { OnTextIcon?.Invoke(sender, e); }
        internal void RaiseOnOnVDBPlayPosition2(object sender, _IVelnerioPlayerUIEvents_OnVDBPlayPosition2Event e) { OnVDBPlayPosition2?.Invoke(sender, e); }
        internal void RaiseOnOnZoom(object sender, _IVelnerioPlayerUIEvents_OnZoomEvent e) { OnZoom?.Invoke(sender, e); }
        internal void RaiseOnOnDropLiveCamera(object sender, _IVelnerioPlayerUIEvents_OnDropLiveCameraEvent e) { OnDropLiveCamera?.Invoke(sender, e); }
        internal void RaiseOnOnMouseAction(object sender, _IVelnerioPlayerUIEvents_OnMouseActionEvent e) { OnMouseAction?.Invoke(sender, e); }
        internal void RaiseOnOnMouseActivate(object sender, _IVelnerioPlayerUIEvents_OnMouseActivateEvent e) { OnMouseActivate?.Invoke(sender, e); }
        internal void RaiseOnOnFrameDetails(object sender, _IVelnerioPlayerUIEvents_OnFrameDetailsEvent e) { OnFrameDetails?.Invoke(sender, e); }
        internal void RaiseOnOnPlayList(object sender, _IVelnerioPlayerUIEvents_OnPlayListEvent e) { OnPlayList?.Invoke(sender, e); }
    }
}
