/*
 * Lays out a grid of camera viewer controls kept in a CamControlArray and passes slot-level
 * commands to them. createLayout picks a layout and rebuilds the array to that layout's slot
 * count. It sizes every slot through findSize and sizeAndPositionControl, then re-applies the
 * stored viewer type, status box, theme and downsample settings; a resize re-runs only the sizing
 * step. Most public methods loop over slots 0 to enumTotalCamera-1 and call a per-slot overload
 * that checks the slot is below that count. The current slot (CurrSlotNo) drives the bottom
 * remote-control panel and the events track bar. The track bar position is seconds from the slot's
 * start time in mSearchTimesList, and two further paths act on the slots: a five-slot mode copies
 * one of slots 0-4 into slot 5, and joystick input moves a highlight or sends PTZ commands to the
 * selected slot.
 */
#define DEBUG

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using System.Runtime.Remoting.Contexts;
using System.Runtime.CompilerServices;
using System.Security.Permissions;
using System.Globalization;

using PelneMex;
using Mivibex.Lib;

namespace DrareRa
{
    [Synchronization]
    public class ViewControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Milliseconds per second. cmbInterval_SelectedIndexChanged multiplies the chosen seconds
        /// by it for the timer, and sixCamera divides iInterval by it to show seconds again.
        /// </summary>
        const int SECOND = 1000;
        const short HALFSEC = 500;
        const short TWOSEC = 2000;
        /// <summary>
        /// Pixel gap placed between neighbouring slots in the grid layouts; each next slot's Left
        /// or Top is the previous slot's edge plus this value.
        /// </summary>
        const short INTERCLEARANCE = 2;
        /// <summary>
        /// Default aspect pair 4:3. sixCamera and twelveCamera compare XASPECT/YASPECT against it
        /// to decide whether to switch to the wide pair.
        /// </summary>
        const short DEFXASPECT = 4;
        const short DEFYASPECT = 3;
        /// <summary>
        /// Wide aspect pair 16:9, used by setAspectRatio(AspectRatio.Wide) and forced by the wide
        /// six- and twelve-camera layouts.
        /// </summary>
        const short WIDEXASPECT = 16;
        const short WIDEYASPECT = 9;
        /// <summary>
        /// Viewer type codes returned by getViewerType on a slot control. The code here compares
        /// slots against PLAYBACK_VIEWER (3) when restoring event marks and when synchronizing
        /// playback.
        /// </summary>
        const short ACTIVEX_VIEWER = 0;
        const short BROWSER_VIEWER = 1;
        const short TRIDENT_VIEWER = 2;
        const short PLAYBACK_VIEWER = 3;
        const short BELMETRA_VIEWER = 4;
        /// <summary>
        /// Zero-based slot index names for the first sixteen slots.
        /// </summary>
        const short FIRSTCAM = 0;
        const short SECCAM = 1;
        const short THIRDCAM = 2;
        const short FOURTHCAM = 3;
        const short FIFTHCAM = 4;
        const short SIXTHCAM = 5;
        const short SEVENTHCAM = 6;
        const short EIGHTHCAM = 7;
        const short NINETHCAM = 8;
        const short TENTHCAM = 9;
        const short ELEVENTHCAM = 10;
        const short TWELVETHCAM = 11;
        const short THIRTEENTHCAM = 12;
        const short FOURTEENTHCAM = 13;
        const short FIFTEENTHCAM = 14;
        const short SIXTEENTHCAM = 15;
        /// <summary>
        /// Pixel height given to the bottom panel when the remote control is shown;
        /// findControlDrawHeight subtracts it from the control height to get the video drawing
        /// height.
        /// </summary>
        const int REMOTECONTROL_HEIGHT = 154;
        /// <summary>
        /// Number of consecutive edge readings JoystickMoved must see before it moves the
        /// highlight. The counter is incremented first and compared with "&lt; 4", so the first
        /// three edge readings return early and the fourth moves the highlight.
        /// </summary>
        const short kNumIgnores = 4;

       
        /// <summary>
        /// Shared data folder for all users; the log files are written below it.
        /// </summary>
        static string AppDataPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
        /// <summary>
        /// Root for the logs folder, built as the common data folder plus "/CalraNia/" and the
        /// application's product name; logError and logDebugMsg append "/logs".
        /// </summary>
        static string AppStartupPath = AppDataPath + "/CalraNia/" + Application.ProductName;
        static string ModuleName = "ViewControl";
        /// <summary>
        /// Static, so every ViewControl instance shares this joystick ignore counter. JoystickMoved
        /// resets it to 0 after every reading it acts on, including centred readings.
        /// </summary>
        static short sIgnoreCommandCount = 0;
        /// <summary>
        /// Source slot (0-4) for the big slot 5 in the five-camera layout, or -1 when nothing has
        /// been copied. btnOn_Click sets it to 0 and the timer advances it modulo 5.
        /// </summary>
        int iCurrSixthSlot = -1;
        /// <summary>
        /// Auto-switch interval in milliseconds. It starts at 5000 to match the timer's initial
        /// Interval and is updated from the interval combo box.
        /// </summary>
        int iInterval = 5000;
#region Members

        /// <summary>
        /// Margin in pixels that findSize subtracts from each side of a cell. sevenCamera and
        /// tenCamera set it to 0 through CLEARANCE, and it stays 0 for later layouts until it is
        /// set again.
        /// </summary>
        short siClearance = 3;
        /// <summary>
        /// Joystick axis thresholds. A reading at or below lowerLimit, or at or above upperLimit,
        /// counts as pushing toward that edge; readings in between are treated as centred.
        /// </summary>
        const int lowerLimit = 4;
        const int upperLimit = 96;
        /// <summary>
        /// Downsample width kept so createLayout can re-apply downsampling to the newly built
        /// slots.
        /// </summary>
        int miDownsampleWidth = 320;      
        /// <summary>
        /// The viewer controls indexed by slot number. The constructor seeds it with
        /// openCameraCtrl1, and the layout methods add or remove controls to match enumTotalCamera.
        /// </summary>
        private CamControlArray camViewArray;
        /// <summary>
        /// Backing field for CurrSlotNo; -1 means no slot is current.
        /// </summary>
        int miCurrSlotNo = -1;
        /// <summary>
        /// Height available for video slots: the control height, minus REMOTECONTROL_HEIGHT when
        /// the remote control is shown. The layout methods use it in place of Height.
        /// </summary>
        int miControlDrawHeight = 440; //default values show correctly in the designer.
        /// <summary>
        /// Labels whose Text mirrors the per-slot event id. Both setEventId overloads test it for
        /// null before writing to it.
        /// </summary>
        ArrayList alEventLabelList = null;
        /// <summary>
        /// Per-slot event id strings. Of the layouts, only createFourcamView and createNinecamView
        /// allocate it, sizing it to their slot count.
        /// </summary>
        string[] ArrStrEventId = null;
        /// <summary>
        /// Category string per slot (64 entries), filled by init. The category overloads of
        /// restartVideo, setCAM_FPS and updateCamFPS compare against it.
        /// </summary>
        string[] slotCategory = null;

        private ThemeColor enumTheme = ThemeColor.SteelGray;
        /// <summary>
        /// Viewer type that createLayout applies to every slot after a layout is built; its ordinal
        /// is passed as the viewer code.
        /// </summary>
        private Viewer enumDefaultViewer = Viewer.Mivibex;
        private CommonLib.PlayerMode CurrPlayerMode = CommonLib.PlayerMode.Live;
        /// <summary>
        /// Codec of the current slot, copied in the CurrSlotNo setter. The per-second playback
        /// handler uses it to choose how the time label is written.
        /// </summary>
        private CommonLib.VideoCodec CurrCodec = CommonLib.VideoCodec.MJPEG;
        /// <summary>
        /// Number of slots in the current layout. Its integer value bounds every per-slot loop and
        /// range check. The FiveCam layout sets it to Six because slot 5 is the large copy slot.
        /// </summary>
        private NoOfCam enumTotalCamera = NoOfCam.Zero;
        /// <summary>
        /// Layout last requested; ViewControl_Resize switches on it to re-size slots without
        /// rebuilding them.
        /// </summary>
        private ViewLayout enumCurrLayout = ViewLayout.NoCamera;
        /// <summary>
        /// Connection details for the event query. While it is null, executeDBQueryForSearchParams
        /// does nothing.
        /// </summary>
        private RemotingInfoCls mRemotingInfo = null;

        /// <summary>
        /// Theme choices. Their ordinals (None 0, SteelGray 1, AquaBlue 2) are what setTheme passes
        /// to each slot.
        /// </summary>
        public enum ThemeColor { None, SteelGray, AquaBlue }
        /// <summary>
        /// Default viewer choices. createLayout casts the chosen value to short, so Activex 0,
        /// Browser 1, Mivibex 2 and Playback 3 line up with the viewer code constants above.
        /// </summary>
        public enum Viewer { Activex, Browser, Mivibex, Playback }
        public enum AspectRatio { Normal, Wide }

        /// <summary>
        /// Slot counts. Each member's value equals its number of slots, so casting to int gives the
        /// loop bound used throughout.
        /// </summary>
        public enum NoOfCam
        {
            Zero = 0,
            One = 1,
            Two = 2,
            Four = 4,
            Five = 5,
            Six = 6,
            Seven = 7,
            Nine = 9,
            Ten = 10,
            Twelve = 12,
            Sixteen = 16,
            TwentyFive = 25,
            ThirtySix = 36
        }

        /// <summary>
        /// Layout choices. Each one maps to one create* method in createLayout and one sizing
        /// method in ViewControl_Resize.
        /// </summary>
        public enum ViewLayout
        {
            NoCamera,
            SingleCam,
            TwoCam,
            FourCam,
            FourCamVertical,
            FiveCam,
            SixCam,
            SixCamWide,
            NineCam,
            TwelveCamWide,
            SixteenCam,
            TwentyFiveCam,
            ThirtySixCam,
            SevenCamsSpecial,
            TenCamsSpecial
        }

        public delegate void PlaybackFinishedDisplayingSecondHandler(short iSlotNo, DateTime currentSecondsTimestamp);

        /// <summary>
        /// When true, sizeAndPositionControl returns without moving anything. Every sizing method
        /// sets it back to false at its end.
        /// </summary>
        bool bCreate = false;
        bool bMouseDown = false;
        /// <summary>
        /// True only while the FiveCam layout built by createLayout is active. RemoveAll uses it to
        /// know that the five-slot panel and labels must be hidden.
        /// </summary>
        bool bFiveCam = false;
        /// <summary>
        /// Parent window state remembered while the parent is minimized. Because the stored value
        /// is still Minimized, the first resize after a restore is also skipped; it only refreshes
        /// this field.
        /// </summary>
        FormWindowState currParentWindowState;
                       
        /// <summary>
        /// Current aspect ratio used by findSize. The wide layouts change 4:3 to 16:9, and nothing
        /// in the layout code changes it back.
        /// </summary>
        short XASPECT = DEFXASPECT;
        short YASPECT = DEFYASPECT;

        Hashtable htCgiCtrl = null;

        /// <summary>
        /// Cleared by init and set by showVideo.
        /// </summary>
        bool bZerverConnFound = false;
        /// <summary>
        /// Status box visibility kept so createLayout can re-apply it to newly created slots.
        /// </summary>
        bool mbStatusBoxVisible = false;
        bool mbDownsampleVideo = false;
        /// <summary>
        /// Decides in findControlDrawHeight whether the bottom panel gets REMOTECONTROL_HEIGHT or 0
        /// pixels.
        /// </summary>
        bool mbShowRemoteControl = false;
        
        // Variables and functionality to support highlighting and selecting of slots throughtout the view control.
        short mCurrentJoystickSelectedSlot;
        /// <summary>
        /// Slot outlined by joystick navigation before it is selected; -1 means none. createLayout
        /// and deselectSlots reset both joystick fields to -1.
        /// </summary>
        short mCurrentJoystickHighlightedSlot;
        /// <summary>
        /// Border colours for the joystick highlight and selection. createLayout resets them to
        /// orange and red.
        /// </summary>
        private Color mHighlightColor;
        private Color mSelectColor;
        
        // Variables and functionality to support pop-up notes on the SearchPlayback control.
        DateTime mCurrMouseDownVal;

        /// <summary>
        /// Per-slot event data for up to 64 slots. The CurrSlotNo setter only tests mSlotEventsList
        /// for null before it reuses mEventPtValuesList. executeDBQueryForSearchParams creates both
        /// lists together.
        /// </summary>
        List<DateTime>[] mSlotEventsList;        
        List<Point>[] mEventPointsList;
        /// <summary>
        /// Event positions per slot, as whole seconds after the slot's playback start; these are
        /// the values marked on the track bar.
        /// </summary>
        List<int>[] mEventPtValuesList;
		/// <summary>
		/// Start and end of the last search set for each slot. The track bar converts between its
		/// value and a DateTime by adding seconds to PLAYBACK_START_TIME.
		/// </summary>
		SearchTimes[] mSearchTimesList;

        /// <summary>
        /// A struct, so the array elements exist from allocation and setSearchParams writes their
        /// fields in place without creating them.
        /// </summary>
        private struct SearchTimes
        {
            public DateTime PLAYBACK_START_TIME;
            public DateTime PLAYBACK_END_TIME;
        }


        Image mLogoImage;

        private System.Windows.Forms.Button btnSlot1;
        private System.Windows.Forms.Button btnSlot2;
        private System.Windows.Forms.Button btnSlot3;
        private System.Windows.Forms.Button btnSlot4;
        private System.Windows.Forms.Button btnSlot5;
        private System.Windows.Forms.Label lblSlot;
        private System.Windows.Forms.Button btnOn;
        private System.Windows.Forms.Button btnOff;
        private System.Windows.Forms.Label lblAutoSwitch;
        /// <summary>
        /// Holds the slot 1-5 buttons, the auto-switch ON/OFF buttons and the interval box. It is
        /// shown only for the FiveCam layout.
        /// </summary>
        private System.Windows.Forms.Panel panelSixCamera;
        /// <summary>
        /// Drives auto-switching in the five-camera layout; each tick copies the next source slot
        /// into slot 5.
        /// </summary>
        private System.Windows.Forms.Timer TimerAutoSwitch;
        private System.Windows.Forms.Label lblTimeInterval;
        private System.Windows.Forms.ComboBox cmbInterval;
        private System.Windows.Forms.Button btnClear;
        private System.Windows.Forms.Label l1;
        private System.Windows.Forms.Label l2;
        private System.Windows.Forms.Label l3;
        private System.Windows.Forms.Label l4;
        private System.Windows.Forms.Label l5;
        private System.Windows.Forms.Label lblSec;
        private System.Windows.Forms.ToolTip vcToolTip;
        /// <summary>
        /// Bottom-panel remote control. setRemoteControlParams keeps it in step with the current
        /// slot, and its command events are routed to that slot.
        /// </summary>
        private MivibexRemoteControl.RemoteControl remoteCtrlVideo;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.Panel panel1;
        /// <summary>
        /// Playback position bar. Its value is seconds since the current slot's search start, and
        /// it shows orange marks at event times.
        /// </summary>
        private Mivibex.Controls.ColorTrackBar EventsColorTrackBar;
        /// <summary>
        /// First slot control, placed in the array by the constructor.
        /// </summary>
        private openCamCtrl.openCameraCtrl openCameraCtrl1;
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label lblStatus;
        /// <summary>
        /// Logo shown on the remote control. The setter stores the image and forwards it; an
        /// exception during forwarding is only written to debug output.
        /// </summary>
        public System.Drawing.Image LogoImage
        {
            get
            {
                return mLogoImage;
            }
            set
            {
                try
                {
                    mLogoImage = value;
                    this.remoteCtrlVideo.LogoImage = mLogoImage;
                }
                catch(Exception ex)
                {
                    Debug.WriteLine(ex.ToString());
                }
            }
        }

        /// <summary>
        /// Setting always stores the value. Only a value in [0, Capacity) then clears the track bar
        /// and records the slot's codec. It also restores the stored orange event marks when that
        /// slot is a playback viewer with MJPEG video and has an event list.
        /// </summary>
        public int CurrSlotNo
        {
            get
            {
                return this.miCurrSlotNo;
            }
            set
            {
                this.miCurrSlotNo = value;
                if(this.miCurrSlotNo >= 0 &&
                   this.miCurrSlotNo < camViewArray.Capacity)
                {
                    resetTrackBar();
                    if (camViewArray[this.miCurrSlotNo].getViewerType() == PLAYBACK_VIEWER &&
                        camViewArray[this.miCurrSlotNo].CurrVideoCodec == CommonLib.VideoCodec.MJPEG &&
                        mSlotEventsList[this.miCurrSlotNo] != null)
                    {
                        EventsColorTrackBar.setEventPoints(mEventPtValuesList[this.miCurrSlotNo].ToArray(), Color.Orange);
                    }
                    this.CurrCodec = camViewArray[this.miCurrSlotNo].CurrVideoCodec;
                }
            }
        }

        /// <summary>
        /// Setting shows or hides the track bar at once. The bottom panel height only changes at
        /// the next findControlDrawHeight call, which happens on resize or in createLayout.
        /// </summary>
        public bool ShowRemoteControl
        {
            set
            {
                this.mbShowRemoteControl = value;
                this.EventsColorTrackBar.Visible = value;
            }
            get
            {
                return this.mbShowRemoteControl;
            }
        }

        /// <summary>
        /// Read-only here; the layout creation methods and RemoveAll set the underlying count.
        /// </summary>
        [DefaultValue(typeof(NoOfCam), "None"),
        Category("Custom"),
        Description("Total Number of Cameras in the Control")]
        public NoOfCam TotalCameras
        {
            get
            {
                return enumTotalCamera;
            }
        }

        /// <summary>
        /// Setting rebuilds the whole view through createLayout, which stores the layout again
        /// itself.
        /// </summary>
        [Description("Current View Layout"),
        Category("Custom"),
        DefaultValue(typeof(NoOfCam), "None")]
        public ViewLayout CamViewLayout
        {
            get
            {
                return enumCurrLayout;
            }
            set
            {
                enumCurrLayout = value;
                createLayout(value);
            }
        }

        /// <summary>
        /// Cell margin used by the layout methods; see siClearance for the layouts that set it to
        /// zero.
        /// </summary>
        [DefaultValue(3),
        Category("Custom"),
        Description("Clearance Value while drawing the Control")]
        public short CLEARANCE
        {
            get
            {
                return siClearance;
            }
            set
            {
                siClearance = value;
            }
        }

        /// <summary>
        /// Only stored here; the next createLayout applies it to every slot.
        /// </summary>
        [Category("Custom"),
        Description("default viewer type when the control is created"),
        DefaultValue(typeof(Viewer), "Mivibex")]
        public Viewer DEFAULT_VIEWER
        {
            get
            {
                return enumDefaultViewer;
            }
            set
            {
                enumDefaultViewer = value;
            }
        }

        /// <summary>
        /// Sets this control's colours for the chosen theme and then pushes the theme ordinal to
        /// every existing slot. A value outside the three cases leaves the colours unchanged but is
        /// still stored and pushed.
        /// </summary>
        [Category("Custom"),
        Description("Color Theme for the Control"),
        DefaultValue(typeof(ThemeColor), "SteelGray")]
        public ThemeColor THEME
        {
            get
            {
                return enumTheme;
            }

            set
            {
                switch (value)
                {
                    case ThemeColor.None:
                        {
                            BackColor = Color.FromKnownColor(KnownColor.Control);
                            lblStatus.ForeColor = Color.Black;
                            panelSixCamera.ForeColor = Color.Black;
                            ForeColor = Color.Black;
                            break;
                        }
                    case ThemeColor.SteelGray:
                        {
                            BackColor = Color.FromArgb(64, 64, 64);
                            lblStatus.ForeColor = Color.White;
                            panelSixCamera.ForeColor = Color.White;
                            ForeColor = Color.White;
                            break;
                        }
                    case ThemeColor.AquaBlue:
                        {
                            BackColor = Color.Silver;
                            lblStatus.ForeColor = Color.Black;
                            panelSixCamera.ForeColor = Color.Black;
                            ForeColor = Color.Black;
                            break;
                        }
                }
                // The stored theme is written after the push; createLayout re-applies it from
                // enumTheme to slots created later.
                setTheme((short)value);
                enumTheme = value;
            }
        }

        /// <summary>
        /// Write-only. It keeps a new RemotingInfoCls built from the given value, and
        /// executeDBQueryForSearchParams reads its address and port.
        /// </summary>
        public RemotingInfoCls remotingInfo
        {
            set
            {
                mRemotingInfo = new RemotingInfoCls(value);
            }
        }

        #endregion


        #region EVENTs


        /// <summary>
        /// Each event below pairs a delegate with a protected virtual On* raiser that calls the
        /// handlers only when at least one is attached.
        /// </summary>
        public delegate void camControlMouseEnterHandler(int iSlotNo);
        [Description("Fires when the mouse enters Camera Control"),
        Category("Custom")]
        public event camControlMouseEnterHandler camControlMouseEntered;
        protected virtual void OncamControlMouseEntered(int nSlotNo)
        {
            if (camControlMouseEntered != null)
            {
                camControlMouseEntered(nSlotNo);
            }
        }


        public delegate void camControlMouseLeaveHandler(int iSlotNo);
        [Description("Fires when the mouse leaves Camera Control"),
        Category("Custom")]
        public event camControlMouseLeaveHandler camControlMouseLeft;
        protected virtual void OncamControlMouseLeft(int nSlotNo)
        {
            if (camControlMouseLeft != null)
            {
                camControlMouseLeft(nSlotNo);
            }
        }


        public delegate void camControlMouseMoveHandler(int iSlotNo);
        [Description("Fires when the mouse moves over the Camera Control"),
        Category("Custom")]
        public event camControlMouseMoveHandler camControlMouseMoved;
        protected virtual void OncamControlMouseMoved(int nSlotNo)
        {
            if (camControlMouseMoved != null)
            {
                camControlMouseMoved(nSlotNo);
            }
        }

        public delegate void RemoteControlAdvancedSettingsClickedHandler(string vzIPAddrStr, string camIndexStr);
        [Category("Custom"),
        Description("Fires when the mouse clicked on the Remote Control")]
        
        public event RemoteControlAdvancedSettingsClickedHandler RemoteControlAdvancedSettingsClicked;
        protected virtual void OnRemoteControlAdvancedSettingsClicked(string vzIPAddrStr, string camIndexStr)
        {
            if (RemoteControlAdvancedSettingsClicked != null)
            {
                RemoteControlAdvancedSettingsClicked(vzIPAddrStr, camIndexStr);
            }
        }
        public delegate void RemoteControlMotionDetectionClickedHandler(string vzIPAddrStr, string camIndexStr);
        [Category("Custom"),
        Description("Fires when the mouse moves over the Remote Control")]
        public event RemoteControlMotionDetectionClickedHandler RemoteControlMotionDetectionClicked;
        protected virtual void OnRemoteControlMotionDetectionClicked(string vzIPAddrStr, string camIndexStr)
        {
            if (RemoteControlMotionDetectionClicked != null)
            {
                RemoteControlMotionDetectionClicked(vzIPAddrStr, camIndexStr);
            }
        }
        
        public delegate void AlertAcknowledgedHandler(short psiSlotNo);
        [Description("Fires when the mouse moves over the Camera Control"),
        Category("Custom")]
        public event AlertAcknowledgedHandler AlertAcknowledged;
        protected virtual void OncamControlAlertAcknowledged(short nSlotNo)
        {
            if (AlertAcknowledged != null)
            {
                AlertAcknowledged(nSlotNo);
            }
        }
        
        /// <summary>
        /// CamControlArray passes the slot number as the sender, in string form, so it is parsed
        /// back to a number before the event is raised.
        /// </summary>
        private void CamControlArray_MouseEntered(object sender, System.EventArgs e)
        {
            OncamControlMouseEntered(Int16.Parse((string)sender));
        }

        private void CamControlArray_MouseLeft(object sender, System.EventArgs e)
        {
            OncamControlMouseLeft(Int16.Parse((string)sender));
        }

        private void CamControlArray_MouseMoved(object sender, System.EventArgs e)
        {
            OncamControlMouseMoved(Int32.Parse((string)sender));
        }

        /// <summary>
        /// Forwards a slot's alert acknowledgement unchanged to subscribers of AlertAcknowledged.
        /// </summary>
        private void CamControlArray_AlertAcknowledged(short psiSlotNo)
        {
            OncamControlAlertAcknowledged(psiSlotNo);
        }

        /// <summary>
        /// Brings the remote control and track bar in line with CurrSlotNo. With a single-camera
        /// layout slot 0 is forced current. For a slot in range it sends the camera name and PTZ
        /// type, then sets live or playback mode depending on the slot's player mode. An
        /// uninitialized slot gets a blank view. Otherwise the remote control is cleared. In every
        /// case, every slot other than the current one hides its player selection, so with no
        /// current slot all are hidden.
        /// </summary>
        private void setRemoteControlParams()
        {
            if (enumTotalCamera == NoOfCam.One)
            {
                CurrSlotNo = 0;
            }

            if (CurrSlotNo >= 0 && CurrSlotNo <= (int)enumTotalCamera)
            {
                // Hidden by default; only the playback branch for MJPEG video shows it again.
                EventsColorTrackBar.Visible = false;
                remoteCtrlVideo.setCameraInfo(camViewArray[CurrSlotNo].CAM_NAME, camViewArray[CurrSlotNo].CAM_PTZ_TYPE);

                // Player selection is shown on the current slot only when the layout has more than
                // one slot.
                if ((int)enumTotalCamera > 1)
                {
                    camViewArray[CurrSlotNo].showPlayerSelection(true);
                }

                if (camViewArray[CurrSlotNo].CurrPlayerMode.Equals(CommonLib.PlayerMode.Live))
                {
                    remoteCtrlVideo.setViewMode(camViewArray[CurrSlotNo].CurrVideoCodec, camViewArray[CurrSlotNo].IsInitialized ? MivibexRemoteControl.RemoteControl.ViewMode.Live : MivibexRemoteControl.RemoteControl.ViewMode.Blank);
                    EventsColorTrackBar.Visible = false;
                    resetTrackBar();
                }
                else if(camViewArray[CurrSlotNo].CurrPlayerMode.Equals(CommonLib.PlayerMode.RecVideo))
                {
                    remoteCtrlVideo.setViewMode(camViewArray[CurrSlotNo].CurrVideoCodec, camViewArray[CurrSlotNo].IsInitialized ? MivibexRemoteControl.RemoteControl.ViewMode.Playback : MivibexRemoteControl.RemoteControl.ViewMode.Blank);
                    remoteCtrlVideo.initPlayBackMode(camViewArray[CurrSlotNo].PLAYBK_STARTTIME,
                                                     camViewArray[CurrSlotNo].PLAYBK_ENDTIME,
                                                     camViewArray[CurrSlotNo].PlayBackSpeed,
                                                     camViewArray[CurrSlotNo].PlayBackIsForward);
                   
                    if (camViewArray[CurrSlotNo].CurrVideoCodec == CommonLib.VideoCodec.MJPEG)
                    {
                        EventsColorTrackBar.Visible = true;
                        EventsColorTrackBar.Enabled = true;
                        // Per-second playback events are first switched off on every slot so that,
                        // after the line below, only the current slot reports its position to
                        // CamControlArray_PlaybackFinishedDisplayingSecond.
                        SetRaisePlaybackEventForAllSlots(false);
                        setupEventSliderBar();
                    }
                    // Runs for any codec in RecVideo mode, not only MJPEG.
                    SetRaisePlaybackEventForOneSlot(CurrSlotNo, true);
                }
            }
            else
            {
                remoteCtrlVideo.clearAll();
                resetTrackBar();
            }

            for (short index = 0; index < (int)enumTotalCamera; index++)
            {
                if (CurrSlotNo != index)
                {
                    camViewArray[index].showPlayerSelection(false);
                }
            }
        }


        /// <summary>
        /// Public way to make a slot current and refresh the remote control; a slot outside 0 to
        /// enumTotalCamera is ignored.
        /// </summary>
        public void showPlayerSelection(int piSlotNo)
        {
            if (piSlotNo >= 0 && piSlotNo <= (int)enumTotalCamera)
            {
                CurrSlotNo = piSlotNo;
                setRemoteControlParams();
            }
        }

        /// <summary>
        /// The chained assignment runs the CurrSlotNo setter before the local copy is taken.
        /// Subscribers are notified before the remote control is updated.
        /// </summary>
        private void CamControlArray_VideoCtrl_MouseDown(object sender, System.EventArgs e)
        {
            int nCurrSlotNo = CurrSlotNo = Int32.Parse((string)sender);
            OncamControlMouseDown(nCurrSlotNo);
            setRemoteControlParams();
        }

        private void CamControlArray_FullScreenBtn_MouseDown(object sender, MouseEventArgs e)
        {
            OncamControl_FullScrMouseDown(Int32.Parse((string)sender), e);
        }

        private void CamControlArray_CamControlBtn_MouseDown(object sender, MouseEventArgs e)
        {
            int nCurrSlotNo = Int32.Parse((string)sender);
            OncamControl_CameraCtrlMouseDown(nCurrSlotNo, e);
        }

        /// <summary>
        /// Handles the per-slot toolbar buttons. The live and playback buttons are passed on as a
        /// switch-video event. Synchronize takes the clicked slot's current playback time and gives
        /// every playback-viewer slot a five-minute search window from it, then starts it. For
        /// example, a slot at 10:02:30 makes all playback slots search 10:02:30 to 10:07:30.
        /// </summary>
        private void CamControlArray_Button_MouseDown(short siSlotNo,
                                                      bool bShowLive,
                                                      bool bSynchronize,
                                                      bool bShowPlayback,
                                                      bool bPanic,
                                                      MouseEventArgs e)
        {
            if (bShowLive.Equals(true) ||
                bShowPlayback.Equals(true))
            {
                OncamControl_SwitchVideo(siSlotNo, bShowLive, bShowPlayback, e);
            }
            else if (bSynchronize.Equals(true))
            {
                DateTime dtStartTime = camViewArray[siSlotNo].getCurrPlaybackTime();
                DateTime dtEndTime = dtStartTime.AddMinutes(5);

                for (short iIndex = 0; iIndex < (int)enumTotalCamera; iIndex++)
                {
                    if (camViewArray[iIndex].getViewerType() == PLAYBACK_VIEWER)
                    {
                        setSearchParams(iIndex, dtStartTime.Year, dtStartTime.Month, dtStartTime.Day, dtStartTime.Hour, dtStartTime.Minute, dtStartTime.Second, dtEndTime, "");
                        camViewArray[iIndex].playVideo();
                    }
                }
            }
        }


        public delegate void camCtrl_FullScrBtnMouseDownHndlr(int iSlotNo, MouseEventArgs e);
        [Description("Fires when Mouse pressed on Full screen Button."),
        Category("Custom")]
        public event camCtrl_FullScrBtnMouseDownHndlr camControl_FullScrMouseDown;
        protected virtual void OncamControl_FullScrMouseDown(int iSlotNo, MouseEventArgs e)
        {
            if (camControl_FullScrMouseDown != null)
            {
                camControl_FullScrMouseDown(iSlotNo, e);
            }
        }

        public delegate void camCtrl_CameraCtrlBtnMouseDownHndlr(int iSlotNo, MouseEventArgs e);
        [Description("Fires when Mouse pressed on Camera Control screen Button."),
        Category("Custom")]
        public event camCtrl_CameraCtrlBtnMouseDownHndlr camControl_CameraCtrlMouseDown;
        protected virtual void OncamControl_CameraCtrlMouseDown(int iSlotNo, MouseEventArgs e)
        {
            if (camControl_CameraCtrlMouseDown != null)
            {
                camControl_CameraCtrlMouseDown(iSlotNo, e);
            }
        }


        public delegate void camCtrl_SwitchVideoHandler(int iSlotNo, bool pbLiveVideo, bool pbInstPlay, MouseEventArgs e);
        [Description("Fires when Mouse pressed on Camera Control screen Button."),
        Category("Custom")]
        public event camCtrl_SwitchVideoHandler camControl_SwitchVideo;
        protected virtual void OncamControl_SwitchVideo(int iSlotNo, bool pbShowLive, bool pbShowPlayback, MouseEventArgs e)
        {
            if (camControl_SwitchVideo != null)
            {
                camControl_SwitchVideo(iSlotNo, pbShowLive, pbShowPlayback, e);
            }
        }

        public delegate void camControlDragEnterHandler(int iSlotNo, object sender, DragEventArgs e);
        [Description("Fires when Drag Enters in a camera Control."),
        Category("Custom")]
        public event camControlDragEnterHandler camControlDragEnter;
        protected virtual void OncamControlDragEnter(int iSlotNo, Object sender, DragEventArgs e)
        {
            if (camControlDragEnter != null)
            {
                camControlDragEnter(iSlotNo, sender, e);
            }
        }

        public delegate void camControlDragDropHandler(int iSlotNo, object sender, DragEventArgs e);
        [Description("Fires when Drag and Dropped in a Video Control."),
        Category("Custom")]
        public event camControlDragDropHandler camControlDragDrop;
        protected virtual void OncamControlDragDrop(int iSlotNo, Object sender, DragEventArgs e)
        {
            if (camControlDragDrop != null)
            {
                camControlDragDrop(iSlotNo, sender, e);
            }
        }

        public delegate void camControlMJPGCtrlMouseDownHandler(int iSlotNo);
        [Description("Fires when the mouse is pressed on the Video Control"),
        Category("Custom")]
        public event camControlMJPGCtrlMouseDownHandler camControlMouseDown;
        protected virtual void OncamControlMouseDown(int nSlotNo)
        {
            if (camControlMouseDown != null)
            {
                camControlMouseDown(nSlotNo);
            }
        }

        #endregion

#region UserEvents
        /// <summary>
        /// Public wrappers that let outside code raise the drag events for a slot; the short slot
        /// number widens to int.
        /// </summary>
        public void RaisecamControlDragEnter(short pnSlotNo, Object sender, DragEventArgs e)
        {
            OncamControlDragEnter(pnSlotNo, sender, e);
        }

        public void RaisecamControlDragDrop(short pnSlotNo, Object sender, DragEventArgs e)
        {
            OncamControlDragDrop(pnSlotNo, sender, e);
        }
#endregion
        #region INTERNAL PROPERTIES

        #endregion

#region CONSTRUCTOR

        /// <summary>
        /// InitializeComponent must run first because the array is seeded with openCameraCtrl1,
        /// which it creates. Every array event is then routed to the handlers above.
        /// </summary>
        public ViewControl()
        {
            InitializeComponent();

            camViewArray = new CamControlArray(this);
            camViewArray.AddNewCamControl(openCameraCtrl1);
            slotCategory = new string[64];
            camViewArray.MouseEntered += new System.EventHandler(this.CamControlArray_MouseEntered);
            camViewArray.MouseLeft += new System.EventHandler(this.CamControlArray_MouseLeft);
            camViewArray.MouseMoved += new System.EventHandler(this.CamControlArray_MouseMoved);
            camViewArray.OnAlertAcknowledged += new CamControlArray.AlertAcknowledgedHandler(this.CamControlArray_AlertAcknowledged);
            camViewArray.VideoControl_MouseDown += new System.EventHandler(this.CamControlArray_VideoCtrl_MouseDown);
            camViewArray.FullScreenBtn_MouseDown += new MouseEventHandler(this.CamControlArray_FullScreenBtn_MouseDown);
            camViewArray.CamControlBtn_MouseDown += new MouseEventHandler(this.CamControlArray_CamControlBtn_MouseDown);
            camViewArray.Button_MouseDown += new CamControlArray.Button_MouseDownHandler(CamControlArray_Button_MouseDown);
            camViewArray.CamControl_PlaybackFinishedDisplayingSecond += new CamControlArray.PlaybackFinishedDisplayingSecondHandler(CamControlArray_PlaybackFinishedDisplayingSecond);
            htCgiCtrl = new Hashtable();
            // A static setting, so it turns off cross-thread access checks for every control in
            // the process, not only this one.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;

            // Per-slot arrays are fixed at 64 entries, so slot numbers used with them must stay
            // below 64; the largest layout uses 36.
            this.mSlotEventsList = new List<DateTime>[64];
            this.mEventPointsList = new List<Point>[64];
            this.mEventPtValuesList = new List<int>[64];
            this.mSearchTimesList = new SearchTimes[64];
        }

#endregion

        /// <summary>
        /// Clears and drops the camera array before the container components are disposed. If
        /// DisposeAll already set the array to null, this step is skipped.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (camViewArray != null)
            {
                camViewArray.Clear();
                camViewArray = null;
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Creates the child controls and wires their events. These include the hidden five-slot
        /// panel and labels l1-l5, the status label and the first camera control. The bottom panel
        /// holds the track bar and the remote control.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewControl));
            this.panelSixCamera = new System.Windows.Forms.Panel();
            this.btnSlot1 = new System.Windows.Forms.Button();
            this.lblSec = new System.Windows.Forms.Label();
            this.btnClear = new System.Windows.Forms.Button();
            this.cmbInterval = new System.Windows.Forms.ComboBox();
            this.lblTimeInterval = new System.Windows.Forms.Label();
            this.btnOn = new System.Windows.Forms.Button();
            this.btnOff = new System.Windows.Forms.Button();
            this.lblAutoSwitch = new System.Windows.Forms.Label();
            this.lblSlot = new System.Windows.Forms.Label();
            this.btnSlot5 = new System.Windows.Forms.Button();
            this.btnSlot4 = new System.Windows.Forms.Button();
            this.btnSlot3 = new System.Windows.Forms.Button();
            this.btnSlot2 = new System.Windows.Forms.Button();

            this.TimerAutoSwitch = new System.Windows.Forms.Timer(this.components);
            this.l1 = new System.Windows.Forms.Label();
            this.l2 = new System.Windows.Forms.Label();
            this.l3 = new System.Windows.Forms.Label();
            this.l4 = new System.Windows.Forms.Label();
            this.l5 = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.vcToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.panelBottom = new System.Windows.Forms.Panel();
            this.EventsColorTrackBar = new Mivibex.Controls.ColorTrackBar();
            this.remoteCtrlVideo = new MivibexRemoteControl.RemoteControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.openCameraCtrl1 = new openCamCtrl.openCameraCtrl();
            this.panelSixCamera.SuspendLayout();
            this.panelBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelSixCamera
            // 
            this.panelSixCamera.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.panelSixCamera.BackColor = System.Drawing.Color.Transparent;
            this.panelSixCamera.Controls.Add(this.btnSlot1);
            this.panelSixCamera.Controls.Add(this.lblSec);
            this.panelSixCamera.Controls.Add(this.btnClear);
            this.panelSixCamera.Controls.Add(this.cmbInterval);
            this.panelSixCamera.Controls.Add(this.lblTimeInterval);
            this.panelSixCamera.Controls.Add(this.btnOn);
            this.panelSixCamera.Controls.Add(this.btnOff);
            this.panelSixCamera.Controls.Add(this.lblAutoSwitch);
            this.panelSixCamera.Controls.Add(this.lblSlot);
            this.panelSixCamera.Controls.Add(this.btnSlot5);
            this.panelSixCamera.Controls.Add(this.btnSlot4);
            this.panelSixCamera.Controls.Add(this.btnSlot3);
            this.panelSixCamera.Controls.Add(this.btnSlot2);
            this.panelSixCamera.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.panelSixCamera.ForeColor = System.Drawing.Color.White;
            this.panelSixCamera.Location = new System.Drawing.Point(108, 0);
            this.panelSixCamera.Name = "panelSixCamera";
            this.panelSixCamera.Size = new System.Drawing.Size(440, 40);
            this.panelSixCamera.TabIndex = 0;
            this.panelSixCamera.Visible = false;
            // 
            // btnSlot1
            // 
            this.btnSlot1.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSlot1.Location = new System.Drawing.Point(40, 16);
            this.btnSlot1.Name = "btnSlot1";
            this.btnSlot1.Size = new System.Drawing.Size(24, 18);
            this.btnSlot1.TabIndex = 0;
            this.btnSlot1.Text = "1";
            this.vcToolTip.SetToolTip(this.btnSlot1, "Load Slot 1");
            this.btnSlot1.UseVisualStyleBackColor = false;
            this.btnSlot1.Click += new System.EventHandler(this.btnSlot_Click);
            // 
            // lblSec
            // 
            this.lblSec.Location = new System.Drawing.Point(384, 16);
            this.lblSec.Name = "lblSec";
            this.lblSec.Size = new System.Drawing.Size(24, 16);
            this.lblSec.TabIndex = 12;
            this.lblSec.Text = "sec";
            // 
            // btnClear
            // 
            this.btnClear.Image = ((System.Drawing.Image)(resources.GetObject("btnClear.Image")));
            this.btnClear.Location = new System.Drawing.Point(408, 10);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(32, 24);
            this.btnClear.TabIndex = 11;
            this.vcToolTip.SetToolTip(this.btnClear, "Clear Hotspot");
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            // 
            // cmbInterval
            // 
            this.cmbInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbInterval.Items.AddRange(new object[] {
            "5",
            "6",
            "7",
            "8",
            "9",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30",
            "31",
            "32",
            "33",
            "34",
            "35",
            "36",
            "37",
            "38",
            "39",
            "40",
            "41",
            "42",
            "43",
            "44",
            "45",
            "46",
            "47",
            "48",
            "49",
            "50",
            "51",
            "52",
            "53",
            "54",
            "55",
            "56",
            "57",
            "58",
            "59",
            "60",
            "61",
            "62",
            "63",
            "64",
            "65",
            "66",
            "67",
            "68",
            "69",
            "70",
            "71",
            "72",
            "73",
            "74",
            "75",
            "76",
            "77",
            "78",
            "79",
            "80",
            "81",
            "82",
            "83",
            "84",
            "85",
            "86",
            "87",
            "88",
            "89",
            "90",
            "91",
            "92",
            "93",
            "94",
            "95",
            "96",
            "97",
            "98",
            "99",
            "100",
            "101",
            "102",
            "103",
            "104",
            "105",
            "106",
            "107",
            "108",
            "109",
            "110",
            "111",
            "112",
            "113",
            "114",
            "115",
            "116",
            "117",
            "118",
            "119",
            "120"});
            this.cmbInterval.Location = new System.Drawing.Point(344, 12);
            this.cmbInterval.MaxDropDownItems = 5;
            this.cmbInterval.Name = "cmbInterval";
            this.cmbInterval.Size = new System.Drawing.Size(40, 22);
            this.cmbInterval.TabIndex = 10;
            this.vcToolTip.SetToolTip(this.cmbInterval, "Time interval for switching");
            this.cmbInterval.SelectedIndexChanged += new System.EventHandler(this.cmbInterval_SelectedIndexChanged);
            // 
            // lblTimeInterval
            // 
            this.lblTimeInterval.Location = new System.Drawing.Point(304, 16);
            this.lblTimeInterval.Name = "lblTimeInterval";
            this.lblTimeInterval.Size = new System.Drawing.Size(48, 16);
            this.lblTimeInterval.TabIndex = 9;
            this.lblTimeInterval.Text = "Interval:";
            // 
            // btnOn
            // 
            this.btnOn.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnOn.Location = new System.Drawing.Point(232, 16);
            this.btnOn.Name = "btnOn";
            this.btnOn.Size = new System.Drawing.Size(30, 18);
            this.btnOn.TabIndex = 8;
            this.btnOn.Text = "ON";
            this.vcToolTip.SetToolTip(this.btnOn, "Start Auto switching");
            this.btnOn.UseVisualStyleBackColor = false;
            this.btnOn.Click += new System.EventHandler(this.btnOn_Click);
            // 
            // btnOff
            // 
            this.btnOff.BackColor = System.Drawing.Color.Red;
            this.btnOff.Location = new System.Drawing.Point(264, 16);
            this.btnOff.Name = "btnOff";
            this.btnOff.Size = new System.Drawing.Size(35, 18);
            this.btnOff.TabIndex = 7;
            this.btnOff.Text = "OFF";
            this.vcToolTip.SetToolTip(this.btnOff, "Stop Auto switching");
            this.btnOff.UseVisualStyleBackColor = false;
            this.btnOff.Click += new System.EventHandler(this.btnOff_Click);
            // 
            // lblAutoSwitch
            // 
            this.lblAutoSwitch.Location = new System.Drawing.Point(168, 18);
            this.lblAutoSwitch.Name = "lblAutoSwitch";
            this.lblAutoSwitch.Size = new System.Drawing.Size(72, 16);
            this.lblAutoSwitch.TabIndex = 6;
            this.lblAutoSwitch.Text = "Auto Switch:";
            // 
            // lblSlot
            // 
            this.lblSlot.Location = new System.Drawing.Point(0, 16);
            this.lblSlot.Name = "lblSlot";
            this.lblSlot.Size = new System.Drawing.Size(44, 16);
            this.lblSlot.TabIndex = 5;
            this.lblSlot.Text = "Slot No:";
            // 
            // btnSlot5
            // 
            this.btnSlot5.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSlot5.Location = new System.Drawing.Point(136, 16);
            this.btnSlot5.Name = "btnSlot5";
            this.btnSlot5.Size = new System.Drawing.Size(24, 18);
            this.btnSlot5.TabIndex = 4;
            this.btnSlot5.Text = "5";
            this.vcToolTip.SetToolTip(this.btnSlot5, "Load Slot 5");
            this.btnSlot5.UseVisualStyleBackColor = false;
            this.btnSlot5.Click += new System.EventHandler(this.btnSlot_Click);
            // 
            // btnSlot4
            // 
            this.btnSlot4.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSlot4.Location = new System.Drawing.Point(112, 16);
            this.btnSlot4.Name = "btnSlot4";
            this.btnSlot4.Size = new System.Drawing.Size(24, 18);
            this.btnSlot4.TabIndex = 3;
            this.btnSlot4.Text = "4";
            this.vcToolTip.SetToolTip(this.btnSlot4, "Load Slot 4");
            this.btnSlot4.UseVisualStyleBackColor = false;
            this.btnSlot4.Click += new System.EventHandler(this.btnSlot_Click);
            // 
            // btnSlot3
            // 
            this.btnSlot3.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSlot3.Location = new System.Drawing.Point(88, 16);
            this.btnSlot3.Name = "btnSlot3";
            this.btnSlot3.Size = new System.Drawing.Size(24, 18);
            this.btnSlot3.TabIndex = 2;
            this.btnSlot3.Text = "3";
            this.vcToolTip.SetToolTip(this.btnSlot3, "Load Slot 3");
            this.btnSlot3.UseVisualStyleBackColor = false;
            this.btnSlot3.Click += new System.EventHandler(this.btnSlot_Click);
            // 
            // btnSlot2
            // 
            this.btnSlot2.BackColor = System.Drawing.Color.LightSteelBlue;
            this.btnSlot2.Location = new System.Drawing.Point(64, 16);
            this.btnSlot2.Name = "btnSlot2";
            this.btnSlot2.Size = new System.Drawing.Size(24, 18);
            this.btnSlot2.TabIndex = 1;
            this.btnSlot2.Text = "2";
            this.vcToolTip.SetToolTip(this.btnSlot2, "Load Slot 2");
            this.btnSlot2.UseVisualStyleBackColor = false;
            this.btnSlot2.Click += new System.EventHandler(this.btnSlot_Click);
            // 
            // TimerAutoSwitch
            // 
            this.TimerAutoSwitch.Interval = 5000;
            this.TimerAutoSwitch.Tick += new System.EventHandler(this.TimerAutoSwitch_Tick);
            // 
            // l1
            // 
            this.l1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.l1.Location = new System.Drawing.Point(16, 72);
            this.l1.Name = "l1";
            this.l1.Size = new System.Drawing.Size(16, 16);
            this.l1.TabIndex = 1;
            this.l1.Text = "1";
            this.l1.Visible = false;
            // 
            // l2
            // 
            this.l2.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.l2.Location = new System.Drawing.Point(40, 72);
            this.l2.Name = "l2";
            this.l2.Size = new System.Drawing.Size(16, 16);
            this.l2.TabIndex = 2;
            this.l2.Text = "2";
            this.l2.Visible = false;
            // 
            // l3
            // 
            this.l3.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.l3.Location = new System.Drawing.Point(64, 72);
            this.l3.Name = "l3";
            this.l3.Size = new System.Drawing.Size(16, 16);
            this.l3.TabIndex = 3;
            this.l3.Text = "3";
            this.l3.Visible = false;
            // 
            // l4
            // 
            this.l4.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.l4.Location = new System.Drawing.Point(88, 72);
            this.l4.Name = "l4";
            this.l4.Size = new System.Drawing.Size(16, 16);
            this.l4.TabIndex = 4;
            this.l4.Text = "4";
            this.l4.Visible = false;
            // 
            // l5
            // 
            this.l5.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.l5.Location = new System.Drawing.Point(112, 72);
            this.l5.Name = "l5";
            this.l5.Size = new System.Drawing.Size(16, 16);
            this.l5.TabIndex = 5;
            this.l5.Text = "5";
            this.l5.Visible = false;
            // 
            // lblStatus
            // 
            this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.None)));
            this.lblStatus.BackColor = System.Drawing.Color.Transparent;
            this.lblStatus.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblStatus.ForeColor = System.Drawing.Color.White;
            this.lblStatus.Location = new System.Drawing.Point(292, 208);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(136, 48);
            this.lblStatus.TabIndex = 7;
            this.lblStatus.Text = "Creating View... Please Wait";
            this.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lblStatus.Visible = false;
            // 
            // panelBottom
            // 
            this.panelBottom.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64))))); ;
            this.panelBottom.Controls.Add(this.EventsColorTrackBar);
            this.panelBottom.Controls.Add(this.remoteCtrlVideo);
            this.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelBottom.Location = new System.Drawing.Point(0, 286);
            this.panelBottom.Name = "panelBottom";
            this.panelBottom.Size = new System.Drawing.Size(728, 154);
            this.panelBottom.TabIndex = 9;
            // 
            // EventsColorTrackBar
            // 
            this.EventsColorTrackBar.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.EventsColorTrackBar.BarBorderColor = System.Drawing.Color.Black;
            this.EventsColorTrackBar.BarColor = System.Drawing.Color.DimGray;
            this.EventsColorTrackBar.BarOrientation = Mivibex.Controls.Orientations.Horizontal;
            this.EventsColorTrackBar.ControlCornerStyle = Mivibex.Controls.CornerStyles.Round;
            this.EventsColorTrackBar.Enabled = false;
            this.EventsColorTrackBar.Location = new System.Drawing.Point(132, 4);
            this.EventsColorTrackBar.Maximum = 100;
            this.EventsColorTrackBar.MaximumValueSide = Mivibex.Controls.Poles.Left;
            this.EventsColorTrackBar.Minimum = 0;
            this.EventsColorTrackBar.Name = "EventsColorTrackBar";
            this.EventsColorTrackBar.Size = new System.Drawing.Size(470, 25);
            this.EventsColorTrackBar.TabIndex = 4;
            this.EventsColorTrackBar.TrackerBorderColor = System.Drawing.Color.LightGray;
            this.EventsColorTrackBar.TrackerColor = System.Drawing.Color.White;
            this.EventsColorTrackBar.TrackerSize = 5;
            this.EventsColorTrackBar.Value = 0;
            this.EventsColorTrackBar.MouseDown += new System.Windows.Forms.MouseEventHandler(this.EventsColorTrackBar_MouseDown);
            this.EventsColorTrackBar.ValueChanged += new Mivibex.Controls.ColorTrackBar.ValueChangedEventHandler(this.EventsColorTrackBar_ValueChanged);
            this.EventsColorTrackBar.MouseUp += new System.Windows.Forms.MouseEventHandler(this.EventsColorTrackBar_MouseUp);
            this.EventsColorTrackBar.MouseMove += new System.Windows.Forms.MouseEventHandler(this.EventsColorTrackBar_MouseMove);
            //
            // remoteCtrlVideo
            // 
            this.remoteCtrlVideo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.remoteCtrlVideo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64))))); ;
            this.remoteCtrlVideo.ForeColor = System.Drawing.SystemColors.Control;
            this.remoteCtrlVideo.Location = new System.Drawing.Point(35, 0);
            this.remoteCtrlVideo.LogoImage = ((System.Drawing.Image)(resources.GetObject("remoteCtrlVideo.LogoImage")));
            this.remoteCtrlVideo.Name = "remoteCtrlVideo";
            this.remoteCtrlVideo.PbEndTime = new System.DateTime(((long)(0)));
            this.remoteCtrlVideo.PbStartTime = new System.DateTime(((long)(0)));
            this.remoteCtrlVideo.Size = new System.Drawing.Size(653, 158);
            this.remoteCtrlVideo.TabIndex = 0;
            this.remoteCtrlVideo.SingleStepClicked += new MivibexRemoteControl.RemoteControl.SingleStepClickedHandler(remoteCtrlVideo_SingleStepClicked);
            this.remoteCtrlVideo.AdvancedSettingsClicked += new MivibexRemoteControl.RemoteControl.AdvancedSettingsClickedHandler(remoteCtrlVideo_AdvancedSettingsClicked);
            this.remoteCtrlVideo.GotoPresetCmdIssued += new MivibexRemoteControl.RemoteControl.GotoPresetCmdIssuedHandler(remoteCtrlVideo_GotoPresetCmdIssued);
            this.remoteCtrlVideo.SavePresetCmdIssued += new MivibexRemoteControl.RemoteControl.SavePresetCmdIssuedHandler(remoteCtrlVideo_SavePresetCmdIssued);
            this.remoteCtrlVideo.PlaybackPreviousTimePeriodClicked += new MivibexRemoteControl.RemoteControl.PlaybackPreviousTimePeriodClickedHandler(remoteCtrlVideo_PlaybackPreviousTimePeriodClicked);
            this.remoteCtrlVideo.PbCmdIssued += new MivibexRemoteControl.RemoteControl.PbCmdIssuedHandler(remoteControl_PbCmdIssued);
            this.remoteCtrlVideo.PtzCmdIssued += new MivibexRemoteControl.RemoteControl.PtzCmdIssuedHandler(remoteControl_PtzCmdIssued);
            this.remoteCtrlVideo.PlaybackNextTimePeriodClicked += new MivibexRemoteControl.RemoteControl.PlaybackNextTimePeriodClickedHandler(remoteCtrlVideo_PlaybackNextTimePeriodClicked);
            this.remoteCtrlVideo.MotionDetectionClicked += new MivibexRemoteControl.RemoteControl.MotionDetectionClickedHandler(remoteCtrlVideo_MotionDetectionClicked);
            this.remoteCtrlVideo.PbCmdTimeChangeIssued += new MivibexRemoteControl.RemoteControl.PbCmdTimeChangedHandler(remoteCtrlVideo_PbCmdTimeChangeIssued);
            // 
            // panel1
            // 
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(200, 100);
            this.panel1.TabIndex = 0;
            // 
            // openCameraCtrl1
            // 
            this.openCameraCtrl1.ALERT_AUDIO_FILE = null;
            this.openCameraCtrl1.ALERT_IMAGE = null;
            this.openCameraCtrl1.AllowDrop = true;
            this.openCameraCtrl1.APPL_ICON = null;
            this.openCameraCtrl1.BackColor = System.Drawing.Color.Gray;
            this.openCameraCtrl1.BORDER_COLOR = System.Drawing.Color.Empty;
            this.openCameraCtrl1.BORDER_VISIBLE = false;
            this.openCameraCtrl1.CAM_BRAND = null;
            this.openCameraCtrl1.CAM_FPS = ((short)(0));
            this.openCameraCtrl1.CAM_INDEX = null;
            this.openCameraCtrl1.CAM_LOCAL_REC_STATUS = null;
            this.openCameraCtrl1.CAM_MODEL_NAME = null;
            this.openCameraCtrl1.CAM_NAME = null;
            this.openCameraCtrl1.CAM_PTZ_TYPE = PelneMex.CommonLib.EPtzType.None;
            this.openCameraCtrl1.CAM_REC_STATUS = null;
            this.openCameraCtrl1.CAM_URL = null;
            this.openCameraCtrl1.CurrPlayerMode = PelneMex.CommonLib.PlayerMode.Live;
            this.openCameraCtrl1.FISHEYECAM = 0;
            this.openCameraCtrl1.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.openCameraCtrl1.Location = new System.Drawing.Point(212, 56);
            this.openCameraCtrl1.MEGAPIXEL_CAMERA = false;
            this.openCameraCtrl1.Name = "openCameraCtrl1";
            this.openCameraCtrl1.PLAYBK_ENDTIME = new System.DateTime(2008, 4, 10, 14, 37, 9, 119);
            this.openCameraCtrl1.PLAYBK_STARTTIME = new System.DateTime(2008, 4, 10, 14, 27, 9, 119);
            this.openCameraCtrl1.Size = new System.Drawing.Size(304, 224);
            this.openCameraCtrl1.SlotNumber = 0;
            this.openCameraCtrl1.STATUSBAR_TXT = "";
            this.openCameraCtrl1.TabIndex = 11;
            this.openCameraCtrl1.THEME = ((short)(0));
            this.openCameraCtrl1.USE_DISPOSE = false;
            this.openCameraCtrl1.USE_IPP = false;
            this.openCameraCtrl1.USER_NAME = null;
            this.openCameraCtrl1.USER_PASSWD = null;
            this.openCameraCtrl1.NVR_NAME = null;
            // 
            // ViewControl
            // 
            this.AllowDrop = true;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64))))); ;
            this.Controls.Add(this.openCameraCtrl1);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.l5);
            this.Controls.Add(this.l4);
            this.Controls.Add(this.l3);
            this.Controls.Add(this.l2);
            this.Controls.Add(this.l1);
            this.Controls.Add(this.panelSixCamera);
            this.Controls.Add(this.panelBottom);
            this.ForeColor = System.Drawing.Color.White;
            this.Name = "ViewControl";
            this.Size = new System.Drawing.Size(728, 440);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ViewControl_MouseDown);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.ViewControl_MouseMove);
            this.Resize += new System.EventHandler(this.ViewControl_Resize);
            this.BackColorChanged += new System.EventHandler(this.ViewControl_BackColorChanged);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.ViewControl_MouseUp);
            this.panelSixCamera.ResumeLayout(false);
            this.panelBottom.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #region EVENTS
        #region UserInterface EVENTs
        /// <summary>
        /// While the parent form is minimized, or on the first resize after it was, only the
        /// remembered state is updated. Otherwise the drawing height is recomputed and the current
        /// layout's sizing method runs again. The slot controls are not rebuilt, and NoCamera has
        /// no case.
        /// </summary>
        private void ViewControl_Resize(object sender, System.EventArgs e)
        {

            if (this.ParentForm != null &&
               (ParentForm.WindowState.Equals(FormWindowState.Minimized) ||
                currParentWindowState.Equals(FormWindowState.Minimized)))
            {
                // Parent Form is minimized.
                currParentWindowState = this.ParentForm.WindowState;
            }
            else
            {
                // With the remote control shown, this also calls clearAll on it at every resize.
                findControlDrawHeight();
                switch (enumCurrLayout)
                {
                    case ViewLayout.SingleCam:
                        oneCamera();
                        break;
                    case ViewLayout.TwoCam:
                        twoCamera();
                        break;
                    case ViewLayout.FourCam:
                        fourCamera(false);
                        break;
                    case ViewLayout.FourCamVertical:
                        fourCamera(true);
                        break;
                    case ViewLayout.FiveCam:
                        sixCamera(true, false);
                        break;
                    case ViewLayout.SixCam:
                        sixCamera(false, false);
                        break;
                    case ViewLayout.SixCamWide:
                        sixCamera(false, true);
                        break;
                    case ViewLayout.NineCam:
                        nineCamera();
                        break;
                    case ViewLayout.TwelveCamWide:
                        twelveCamera(true);
                        break;
                    case ViewLayout.SixteenCam:
                        sixteenCamera();
                        break;
                    case ViewLayout.TwentyFiveCam:
                        twentyFiveCameras();
                        break;
                    case ViewLayout.ThirtySixCam:
                        thirtySixCameras();
                        break;
                    case ViewLayout.SevenCamsSpecial:
                        sevenCamera();
                        break;
                    case ViewLayout.TenCamsSpecial:
                        tenCamera();
                        break;
                }
            }
        }
        #endregion

        /// <summary>
        /// Sets the Aspect ratio that the Video is Drawn. The Aspect ratio should be
        /// provided in two Short numbers, the Horizontal and the Vertical e.g. 4:3, 16:9
        /// The Default aspect ratio is 4:3.
        /// </summary>
        /// <param name="psiXAspect">Horizontal Aspect value</param>
        /// <param name="psiYAspect">Vertical Aspect Value</param>
        public void setAspectRatio(short psiXAspect, short psiYAspect)
        {
            // Only stores the pair; it takes effect at the next layout or resize. Both values must
            // be non-zero because findSize divides by them.
            XASPECT = psiXAspect;
            YASPECT = psiYAspect;
        }

        /// <summary>
        /// Sets the Aspect ratio that the Video is Drawn. Normal =4:3; 
        /// Wide = 16:9.
        /// </summary>
        /// <param name="enumAspect">Enumerator that is either Normal (4:3) or Wide (16:9)</param>
        public void setAspectRatio(AspectRatio enumAspect)
        {
            // Any other enum value leaves the current ratio unchanged.
            switch (enumAspect)
            {
                case AspectRatio.Normal:
                    XASPECT = DEFXASPECT;
                    YASPECT = DEFYASPECT;
                    break;
                case AspectRatio.Wide:
                    XASPECT = WIDEXASPECT;
                    YASPECT = WIDEYASPECT;
                    break;
            }
        }

        public void clearAllSlots()
        {
            this.camViewArray.ClearAllSlots();
        }

        /// <summary>
        /// Errors from clearing a slot are logged to the error log and not thrown.
        /// </summary>
        public void clearSlot(short slotNo)
        {
            try
            {
                camViewArray.ClearSlot(slotNo);
            }catch(Exception ex)
            {
                logError("ClearSlot->", ex);
            }
        }


        /// <summary>
        /// Sets how much height the slots may use. For example, at the default height 440 with the
        /// remote control shown, the bottom panel gets 154 pixels and slots get 286. With it hidden
        /// the panel collapses to 0 and slots get all 440.
        /// </summary>
        private void findControlDrawHeight()
        {
            if (ShowRemoteControl)
            {
                this.panelBottom.Height = REMOTECONTROL_HEIGHT;
                this.miControlDrawHeight = this.Height - REMOTECONTROL_HEIGHT;

                this.remoteCtrlVideo.clearAll();
            }
            else
            {
                this.panelBottom.Height = 0;
                this.miControlDrawHeight = this.Height;
            }
        }

        /// <summary>
        /// Rebuilds the view for a layout: it stops auto-switching, hides the five-slot extras and
        /// works out the drawing height. It then builds and sizes the slots, re-applies stored
        /// settings, and resets the joystick and current-slot state. Any exception is shown in a
        /// message box.
        /// </summary>
        [Description("Creates view Layout based on number of Cameras")]
        public void createLayout(ViewLayout penumLayout)
        {
            bFiveCam = false;
            try
            {
                TimerAutoSwitch.Stop();
                panelSixCamera.Visible = false;
                l1.Visible = l2.Visible = l3.Visible = l4.Visible = l5.Visible = false;

                // Must run before the create* methods below, because they size slots from
                // miControlDrawHeight.
                findControlDrawHeight();

                this.enumCurrLayout = penumLayout;
                this.resetTrackBar();

                switch (penumLayout)
                {
                    case ViewLayout.NoCamera:
                        enumTotalCamera = NoOfCam.Zero;
                        camViewArray.RemoveAll();
                        break;
                    case ViewLayout.SingleCam:
                        createOnecamView();
                        break;
                    case ViewLayout.TwoCam:
                        createTwocamView();
                        break;
                    case ViewLayout.FourCam:
                        createFourcamView(false);
                        break;
                    case ViewLayout.FourCamVertical:
                        createFourcamView(true);
                        break;
                    case ViewLayout.FiveCam:
                        bFiveCam = true;
                        panelSixCamera.Visible = true;
                        l1.Visible = l2.Visible = l3.Visible = l4.Visible = l5.Visible = true;
                        createFivecamView();
                        break;
                    case ViewLayout.SixCam:
                        createSixcamView(false);
                        break;
                    case ViewLayout.SixCamWide:
                        createSixcamView(true);
                        break;
                    case ViewLayout.NineCam:
                        createNinecamView();
                        break;
                    case ViewLayout.TwelveCamWide:
                        createTwelevecamView(true);
                        break;
                    case ViewLayout.SixteenCam:
                        createSixteencamView();
                        break;
                    case ViewLayout.TwentyFiveCam:
                        createTwentyFivecamView();
                        break;
                    case ViewLayout.ThirtySixCam:
                        createThirtySixcamView();
                        break;
                    case ViewLayout.SevenCamsSpecial:
                        createSevenCamView();
                        break;
                    case ViewLayout.TenCamsSpecial:
                        createTenCamView();
                        break;
                    default:
                        // An unrecognised layout returns here, skipping the settings re-applied
                        // below.
                        return;
                }

                //Set the DefaultViewer Type. The Default viewer should be of type Mivibex.
                // The controls are re-created for the new layout, so their existing
                // properties are applied again here.
                setViewerType((short)this.enumDefaultViewer);

                setStatusTxtBoxVisible(this.mbStatusBoxVisible);

                setTheme((short)this.enumTheme);
                clearTridentMPJGMsg();

                if(this.mbDownsampleVideo)
                    downSampleVideo(this.mbDownsampleVideo, this.miDownsampleWidth);

                this.mCurrentJoystickSelectedSlot = -1;
                this.mCurrentJoystickHighlightedSlot = -1;
                this.mHighlightColor = Color.Orange;
                this.mSelectColor = Color.Red;
                // With no current slot, setRemoteControlParams clears the remote control. In the
                // single-camera layout it instead forces slot 0 current.
                this.CurrSlotNo = -1;
                setRemoteControlParams();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + " in " + ex.Source);
            }
        }

        public void setBorderVisible(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                this.setBorderVisible(i, pbVisible);
            }
        }

        public void setBorderColor(Color pColor)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                this.setBorderColor(i, pColor);
            }
        }

        /// <summary>
        /// The per-slot overload applies the viewer type only to slots whose codec is MJPEG.
        /// </summary>
        public void setViewerType(short pnViewer)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                this.setViewerType(i, pnViewer);
            }
        }

        /// <summary>
        /// Switches every slot to live and then refreshes the remote control for the current slot's
        /// new mode.
        /// </summary>
        public void switchToLive()
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                switchToLive(i);
            }

            setRemoteControlParams();
        }

        public void setCAM_FPS(short pnFPS)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setCAM_FPS(i, pnFPS);
            }
        }

        /// <summary>
        /// Writes the theme directly to each slot control without the per-slot range check.
        /// </summary>
        public void setTheme(short psiTheme)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                this.camViewArray[i].THEME = psiTheme;
            }
        }

        /// <summary>
        /// Restarts only the slots whose stored category equals the given string; slots with no
        /// category are skipped.
        /// </summary>
        public void restartVideo(string sSlotCat)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                if (slotCategory[i] != null && slotCategory[i].Equals(sSlotCat))
                {
                    reStartVideoOnSlot(i);
                }
            }
        }

        public void restartVideo()
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                reStartVideoOnSlot(i);
            }
        }

        /// <summary>
        /// Stops the slot outright (false, so playback is stopped, not paused) and starts it again.
        /// showVideo also refreshes the remote control if the slot is current.
        /// </summary>
        public void reStartVideoOnSlot(short lnIndex)
        {
            try
            {
                stopVideo(lnIndex, false);
                showVideo(lnIndex);
            }
            catch (Exception ex)
            {
                showError("reStartVideoOnSlot", ex);
            }
        }

        public void setCAM_FPS(short pnFPS, string strSlotCat)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                if (slotCategory[i] != null && slotCategory[i].Equals(strSlotCat))
                {
                    setCAM_FPS(i, pnFPS);
                }
            }
        }

        /// <summary>
        /// Only stores the frame rate; unlike updateCamFPS it does not restart the video.
        /// </summary>
        public void setCAM_FPS(short pnSlotNo, short pnFPS)
        {
            try
            {
                if (pnSlotNo < ((int)enumTotalCamera))
                {
                    this.camViewArray[pnSlotNo].CAM_FPS = pnFPS;
                }
            }
            catch (Exception ex)
            {
                showError("setCAM_FPS", ex);
            }
        }
        public void updateCamFPSForAllSlots(short pnFPS)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
                updateCamFPS(i, pnFPS);
        }

        [Description("update Live Video  Frame Rate for all slots with this slot type")]
        public void updateCamFPS(short pnFPS, string strSlotCat)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                if (slotCategory[i] != null && slotCategory[i].Equals(strSlotCat))
                    updateCamFPS(i, pnFPS);
            }
        }
        /// <summary>
        /// A slot counts as filled when it is below the layout count, has a control, and that
        /// control has a non-empty NVR_IPADDR. Any exception, for example from an index the array
        /// rejects, is logged and reported as false.
        /// </summary>
        public bool IsSlotFilled(short pnSlotNo)
        {
            try
            {
                if (pnSlotNo < (int)enumTotalCamera)
                {
                    if (this.camViewArray[pnSlotNo] != null)
                    {
                        if (this.camViewArray[pnSlotNo].NVR_IPADDR == null ||
                            this.camViewArray[pnSlotNo].NVR_IPADDR.Length == 0)
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                logError("IsSlotFilled: pnSlotNo-" + pnSlotNo + " enumTotalCamera-" + enumTotalCamera.ToString(), ex);
                return false;
            }
        }

        /// <summary>
        /// Applies a new frame rate and restarts the slot so it takes effect. It returns false,
        /// without changing anything, for slots IsSlotFilled rejects.
        /// </summary>
        public bool updateCamFPS(short pnSlotNo, short pnFPS)
        {
            try
            {
                if (IsSlotFilled(pnSlotNo).Equals(true))
                {
                    this.camViewArray[pnSlotNo].CAM_FPS = pnFPS;
                    reStartVideoOnSlot(pnSlotNo);
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                showError("updateCamFPS", ex);
                return false;
            }
        }

        public void setCurrTimeVisible(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setCurrTimeVisible(i, pbVisible);
            }
        }

        public void setPROTOCOL(string psPROTOCOL)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setPROTOCOL(i, psPROTOCOL);
            }
        }

        public void showSlotNumber(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                showSlotNumber(i, pbVisible);
            }
        }

        public void showCamModelOnStatus(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                showCamModelOnStatus(i, pbVisible);
            }
        }

        public void showVzNameOnStatus(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                showVzNameOnStatus(i, pbVisible);
            }
        }

        /// <summary>
        /// Remembers the choice so createLayout can re-apply it after rebuilding the slots.
        /// </summary>
        public void setStatusTxtBoxVisible(bool pbVisible)
        {
            this.mbStatusBoxVisible = pbVisible;
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setStatusTxtBoxVisible(i, pbVisible);
            }
        }

        public void setRecStatusVisible(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setRecStatusVisible(i, pbVisible);
            }
        }

        public void setLocalRecStatusVisible(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setLocalRecStatusVisible(i, pbVisible);
            }
        }

        public void setLockStatusVisible(bool pbVisible)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setLockStatusVisible(i, pbVisible);
            }
        }

        /// <summary>
        /// Remembers the setting and width so createLayout can re-apply them to new slots.
        /// </summary>
        public void downSampleVideo(bool pbDownSample, int piDownsampleWidth)
        {
            this.mbDownsampleVideo = pbDownSample;
            this.miDownsampleWidth = piDownsampleWidth;
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                downSampleVideoInSlot(i, pbDownSample, piDownsampleWidth);
            }
        }

        public void showVideo()
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                showVideo(i);
            }
        }

        public void stopVideo(bool pbPausePlayback)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                stopVideo(i, pbPausePlayback);
            }
        }

        /// <summary>
        /// Sets the same event id on every slot and its label, but only when the label list exists.
        /// It writes ArrStrEventId for every slot index, so that array must have at least
        /// enumTotalCamera entries.
        /// </summary>
        public void setEventId(string pstrEventId)
        {
            if (alEventLabelList != null)
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    ArrStrEventId[i] = pstrEventId;
                    if (i < alEventLabelList.Count)
                        ((System.Windows.Forms.Label)alEventLabelList[i]).Text = pstrEventId;
                }
            }
        }

        #endregion

#region PRIVATE FUNCTIONS
        /// <summary>
        /// The count is set to Zero before RemoveAll so that loops bounded by it see no slots while
        /// the array changes. The status label is visible while the slot is sized. No control is
        /// added here, so slot 0 must already be in the array.
        /// </summary>
        private void createOnecamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.One;
            oneCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// Like the other create* methods, it adds controls starting at the array's current Count,
        /// so controls still in the array are kept and only the shortfall up to the layout count is
        /// added.
        /// </summary>
        private void createTwocamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Two;

            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            twoCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// Also allocates a four-entry event id array for this layout.
        /// </summary>
        private void createFourcamView(bool pbVertical)
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Four;
            ArrStrEventId = new string[(int)enumTotalCamera];
            for (int k = this.camViewArray.Count; k < (int)this.enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            fourCamera(pbVertical);
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// The five-camera layout builds six slots: five sources and a large slot 5 that receives
        /// copies. It sizes them with the five-slot panel shown.
        /// </summary>
        private void createFivecamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Six;
            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            sixCamera(true, false);
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createSixcamView(bool pbWide)
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Six;
            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            sixCamera(false, pbWide);
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createSevenCamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Seven;
            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            sevenCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createTenCamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Ten;
            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            tenCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// Also allocates a nine-entry event id array for this layout.
        /// </summary>
        private void createNinecamView()
        {
            enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Nine;
            ArrStrEventId = new string[(int)enumTotalCamera];

            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            nineCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createTwelevecamView(bool pbWide)
        {
            enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Twelve;

            for (int k = camViewArray.Count; k < (int)enumTotalCamera; k++)
            {
                this.camViewArray.AddNewCamControl();
            }
            twelveCamera(pbWide);
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createSixteencamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.Sixteen;

            for (int i = camViewArray.Count; i < (int)enumTotalCamera; i++)
            {
                this.camViewArray.AddNewCamControl();
            }
            sixteenCamera();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createTwentyFivecamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.TwentyFive;

            for (int i = camViewArray.Count; i < (int)enumTotalCamera; i++)
            {
                this.camViewArray.AddNewCamControl();
            }
            twentyFiveCameras();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        private void createThirtySixcamView()
        {
            this.enumTotalCamera = NoOfCam.Zero;
            this.camViewArray.RemoveAll();
            this.lblStatus.Visible = true;
            this.enumTotalCamera = NoOfCam.ThirtySix;

            for (int i = camViewArray.Count; i < (int)enumTotalCamera; i++)
            {
                this.camViewArray.AddNewCamControl();
            }
            thirtySixCameras();
            this.lblStatus.Visible = false;
            showOpenCamCtrl(true);
        }

        /// <summary>
        /// Sets size before position for one slot; it does nothing while bCreate is true. Layout
        /// methods read earlier slots' Left and Top to place later ones, so they must place slots
        /// in dependency order.
        /// </summary>
        private void sizeAndPositionControl(short pnSlotNo, int piWidth, int piHeight, int piLeft, int piTop)
        {
            if (bCreate.Equals(true))
            {
                return;
            }
            this.camViewArray[pnSlotNo].Width = piWidth;
            this.camViewArray[pnSlotNo].Height = piHeight;
            this.camViewArray[pnSlotNo].Left = piLeft;
            this.camViewArray[pnSlotNo].Top = piTop;
        }

        /// <summary>
        /// Fits the largest box of ratio XASPECT:YASPECT into a cell less the clearance on each
        /// side. It returns {width, height, left inset, top inset}. For example, with a 364 by 286
        /// cell and clearance 3, the inner size is 358 by 280. Height 280 gives 93 units, but 93*4
        /// exceeds 358, so the height is reduced until 269/3 gives 89. The result is {356, 267, 1,
        /// 6}.
        /// </summary>
        private int[] findSize(int piWidth, int piHeight, int piClearance)
        {
            int[] iSize = { 80, 60, piClearance, piClearance };
            int iMeWidth, iMeHeight, iControlWidth, iControlHeight, iSizeArea, iControlWidthShort, iControlHeightSmall;
            iMeWidth = piWidth;
            iMeHeight = piHeight;
            iControlWidth = iControlHeight = 0;

            iControlWidth = iMeWidth - (2 * piClearance);
            iControlHeight = iMeHeight - (2 * piClearance);

            iControlHeightSmall = iControlHeight;
            // Wide or square cells start from the height and shrink it until the matching width
            // fits; tall cells take the unit straight from the width.
            if (iControlWidth >= iControlHeight)
            {
                iSizeArea = iControlHeight / YASPECT;
                while ((iSizeArea * XASPECT) > iControlWidth)
                {
                    iControlHeightSmall--;
                    iSizeArea = (iControlHeightSmall / YASPECT);
                }
            }
            else
            {
                iSizeArea = iControlWidth / XASPECT;
            }
            // Integer division truncates, so width and height are whole multiples of the aspect
            // unit.
            iControlWidthShort = iSizeArea * XASPECT;
            iControlHeightSmall = iSizeArea * YASPECT;
            iSize[0] = iControlWidthShort;
            iSize[1] = iControlHeightSmall;
            iSize[2] = (iControlWidth - iControlWidthShort) / 2;
            iSize[3] = (iControlHeight - iControlHeightSmall) / 2;

            return iSize;
        }
#endregion

#region PUBLIC FUNCTIONS
        /// <summary>
        /// Shows or hides the current slots, then empties the layout. When the five-camera layout
        /// is active it also hides the panel and labels and forgets the copy source. Errors are
        /// logged.
        /// </summary>
        public void RemoveAll(bool bVisible)
        {
            try
            {
                showOpenCamCtrl(bVisible);
                if ((short)TotalCameras == 6 &&
                    bFiveCam.Equals(true))
                {
                    panelSixCamera.Visible = false;
                    l1.Visible = l2.Visible = l3.Visible = l4.Visible = l5.Visible = false;
                    iCurrSixthSlot = -1;
                }
                enumTotalCamera = NoOfCam.Zero;
                camViewArray.RemoveAll();
            }
            catch (Exception ex)
            {
                logError("ViewControl-RemoveAll", ex);
            }
        }

        /// <summary>
        /// Sets the count to zero and drops the array reference without clearing it; Dispose then
        /// skips its Clear because the field is null.
        /// </summary>
        public void DisposeAll(bool bVisible)
        {
            showOpenCamCtrl(bVisible);
            enumTotalCamera = NoOfCam.Zero;
            camViewArray = null;
        }

        /// <summary>
        /// Loops over the layout count, so it relies on the array holding at least that many
        /// controls when Count is above zero.
        /// </summary>
        private void showOpenCamCtrl(bool bVisible)
        {
            if (camViewArray != null && camViewArray.Count > 0)
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    camViewArray[i].Visible = bVisible;
                }
            }
        }

        /// <summary>
        /// The single slot fills the drawing area less the clearance on each side, with no aspect
        /// fitting. For example, 728 by 286 with clearance 3 gives 722 by 280 at (3, 3).
        /// </summary>
        private void oneCamera()
        {
            sizeAndPositionControl(0, this.Width - (2 * CLEARANCE),
                                   this.miControlDrawHeight - (2 * CLEARANCE),
                                   CLEARANCE, CLEARANCE);

            bCreate = false;
        }

        /// <summary>
        /// Two aspect-fitted slots side by side, centred as a pair. For example, 728 by 286 with
        /// clearance 3 gives 356 by 267 slots. Slot 0 is at left (728-712)/2+3 = 11 and top
        /// (286-267)/2+3 = 12, and slot 1 at left 11+356+2 = 369.
        /// </summary>
        private void twoCamera()
        {
            int[] Size = findSize(this.Width / 2, this.miControlDrawHeight, CLEARANCE);
            sizeAndPositionControl(0, Size[0], Size[1],
                                   (((this.Width - (Size[0] * 2))) / 2) + CLEARANCE,
                                   (this.miControlDrawHeight - Size[1]) / 2 + CLEARANCE);

            sizeAndPositionControl(1, Size[0], Size[1],
                                   this.camViewArray[0].Left + Size[0] + INTERCLEARANCE,
                                   this.camViewArray[0].Top);
            bCreate = false;
        }

        /// <summary>
        /// Either a 2x2 grid (0 1 / 2 3) centred in the area, or a single column of four stacked
        /// slots centred horizontally.
        /// </summary>
        private void fourCamera(bool pbVertical)
        {
            int[] Size;
            if (pbVertical.Equals(false))
            {
                Size = findSize(this.Width / 2, this.miControlDrawHeight / 2, CLEARANCE);
                sizeAndPositionControl(0, Size[0], Size[1], ((this.Width - (Size[0] * 2)) / 2) + CLEARANCE, ((this.miControlDrawHeight - (Size[1] * 2)) / 2) + CLEARANCE);
                sizeAndPositionControl(1, Size[0], Size[1], this.camViewArray[0].Left + Size[0] + INTERCLEARANCE, this.camViewArray[0].Top);
                sizeAndPositionControl(2, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[0].Top + Size[1] + INTERCLEARANCE);
                sizeAndPositionControl(3, Size[0], Size[1], this.camViewArray[0].Left + Size[0] + INTERCLEARANCE, this.camViewArray[2].Top);
            }
            else
            {
                Size = findSize(this.Width, this.miControlDrawHeight / 4, CLEARANCE);
                sizeAndPositionControl(0, Size[0], Size[1], (this.Width - Size[0]) / 2 + CLEARANCE, ((this.miControlDrawHeight - (Size[1] * 4)) / 2) + CLEARANCE);
                sizeAndPositionControl(1, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[0].Top + Size[1] + INTERCLEARANCE);
                sizeAndPositionControl(2, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[1].Top + Size[1] + INTERCLEARANCE);
                sizeAndPositionControl(3, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[2].Top + Size[1] + INTERCLEARANCE);

            }
            bCreate = false;
        }

        /// <summary>
        /// Splits the area into quadrants sized by findSize with no clearance. The top-left
        /// quadrant is tiled by four half-size slots (0 1 / 2 3), and slots 4, 5 and 6 fill the
        /// top-right, bottom-left and bottom-right quadrants. For example, at 728 by 286 a quadrant
        /// is 188 by 141 with offsets 176 and 2, and slots 0-3 are 94 by 70.
        /// </summary>
        private void sevenCamera()
        {
            // need to override and set the clearance to 0
            // since we need the video have no
            // space between them.
            CLEARANCE = 0;
            int[] sizeOfSmallBox = findSize(this.Width / 2, this.miControlDrawHeight / 2, 0);
            int[] sizeOfLargeBox;
            int offsetFromLeft = (this.Width - (sizeOfSmallBox[0] * 2)) / 2 + CLEARANCE;
            int offsetFromTop = (this.miControlDrawHeight - (sizeOfSmallBox[1] * 2)) / 2 + CLEARANCE;
            int bigBoxWidth = sizeOfSmallBox[0];
            int bigBoxHeight = sizeOfSmallBox[1];
            sizeOfLargeBox = new int[2];
            sizeOfLargeBox[0] = bigBoxWidth / 2;
            sizeOfLargeBox[1] = bigBoxHeight / 2;

            sizeAndPositionControl(0, sizeOfLargeBox[0], sizeOfLargeBox[1],
                offsetFromLeft, offsetFromTop);

            sizeAndPositionControl(1, sizeOfLargeBox[0], sizeOfLargeBox[1],
                this.camViewArray[0].Left + sizeOfLargeBox[0], offsetFromTop);

            sizeAndPositionControl(2, sizeOfLargeBox[0], sizeOfLargeBox[1],
                this.camViewArray[0].Left, offsetFromTop + sizeOfLargeBox[1]);

            sizeAndPositionControl(3, sizeOfLargeBox[0], sizeOfLargeBox[1],
                offsetFromLeft + sizeOfLargeBox[0], this.camViewArray[2].Top);

            sizeAndPositionControl(4, sizeOfSmallBox[0], sizeOfSmallBox[1],
                offsetFromLeft + sizeOfSmallBox[0], offsetFromTop);

            sizeAndPositionControl(5, sizeOfSmallBox[0], sizeOfSmallBox[1],
                offsetFromLeft, offsetFromTop + sizeOfSmallBox[1]);

            sizeAndPositionControl(6, sizeOfSmallBox[0], sizeOfSmallBox[1],
                offsetFromLeft + sizeOfSmallBox[0], this.camViewArray[5].Top);

            bCreate = false;
        }

        /// <summary>
        /// Slots 0 and 1 fill the two top quadrants. Each bottom quadrant is tiled by four
        /// half-size slots: 2 3 / 4 5 on the left and 6 7 / 8 9 on the right. The clearance is
        /// forced to 0 so the slots touch.
        /// </summary>
        private void tenCamera()
        {
            CLEARANCE = 0;
            int[] sizeOfLargeBox = findSize(this.Width / 2, this.miControlDrawHeight / 2, 0);
            int bigBoxWidth = sizeOfLargeBox[0];
            int bigBoxHeight = sizeOfLargeBox[1];
            sizeAndPositionControl(0, bigBoxWidth, bigBoxHeight,
                                   (this.Width - (bigBoxWidth * 2)) / 2,
                                   (this.miControlDrawHeight - (bigBoxHeight * 2)) / 2);

            sizeAndPositionControl(1, bigBoxWidth, bigBoxHeight,
                                this.camViewArray[0].Left + bigBoxWidth,
                                this.camViewArray[0].Top);

            int smallerBoxWidth = bigBoxWidth / 2;
            int smallerBoxHeight = bigBoxHeight / 2;
            // Writes the computed box sizes and area to debug output only.
            Debug.WriteLine("smallerBoxWidth = " + smallerBoxWidth);
            Debug.WriteLine("smallerBoxHeight = " + smallerBoxHeight);
            Debug.WriteLine("largerBoxWidth = " + bigBoxWidth);
            Debug.WriteLine("largerBoxHeight = " + bigBoxHeight);
            Debug.WriteLine("MeWidth = " + this.Width);
            Debug.WriteLine("MeHeight = " + this.miControlDrawHeight);

            sizeAndPositionControl(2, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[0].Left,
                                this.camViewArray[0].Top + bigBoxHeight);

            sizeAndPositionControl(3, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[2].Left + smallerBoxWidth,
                                this.camViewArray[2].Top);

            sizeAndPositionControl(4, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[2].Left,
                                this.camViewArray[2].Top + smallerBoxHeight);

            sizeAndPositionControl(5, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[4].Left + smallerBoxWidth,
                                this.camViewArray[4].Top);

            sizeAndPositionControl(6, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[3].Left + smallerBoxWidth,
                                this.camViewArray[3].Top);

            sizeAndPositionControl(7, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[6].Left + smallerBoxWidth,
                                this.camViewArray[6].Top);

            sizeAndPositionControl(8, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[6].Left,
                                this.camViewArray[6].Top + smallerBoxHeight);

            sizeAndPositionControl(9, smallerBoxWidth, smallerBoxHeight,
                                this.camViewArray[8].Left + smallerBoxWidth,
                                this.camViewArray[8].Top);
            bCreate = false;
        }

        /// <summary>
        /// The wide variant switches 4:3 to 16:9 and uses a 2 by 3 grid. Otherwise slot 5 spans two
        /// columns and two rows at the top left, slots 0 and 1 stack to its right, and slots 4, 3
        /// and 2 form the bottom row from left to right. With the panel shown, the grid starts
        /// below it and the numbered labels are placed beside slots 0 and 1 and under slots 2 to 4.
        /// </summary>
        private void sixCamera(bool bShowPanel, bool pbWide)
        {
            if (pbWide.Equals(true) &&
                bShowPanel.Equals(false))
            {
                if (XASPECT.Equals(DEFXASPECT) &&
                    YASPECT.Equals(DEFYASPECT))
                {
                    XASPECT = WIDEXASPECT;
                    YASPECT = WIDEYASPECT;
                }
                addCameras((short)6, 2, 3);
            }
            else
            {
                int[] Size;
                int iOffsetTop, iLeftPos, iRightPos;
                if (bShowPanel.Equals(true))
                {
                    // The panel height plus 13 pixels is taken off the drawing height before
                    // dividing it into three rows.
                    Size = findSize(this.Width / 3,
                                    (this.miControlDrawHeight - panelSixCamera.Height - 13) / 3,
                                    CLEARANCE);
                    iOffsetTop = panelSixCamera.Height;
                  
                }
                else
                {
                    Size = findSize(this.Width / 3, this.miControlDrawHeight / 3, CLEARANCE);
                    iOffsetTop = (this.miControlDrawHeight - (Size[1] * 3)) / 2 + CLEARANCE;
                }

                iLeftPos = (this.Width - (Size[0] * 3)) / 2 + CLEARANCE;
                iRightPos = iLeftPos + Size[0] + INTERCLEARANCE;

                sizeAndPositionControl(0, Size[0], Size[1], iLeftPos + (Size[0] * 2) + 4, iOffsetTop);
                sizeAndPositionControl(1, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[0].Top + Size[1] + INTERCLEARANCE);
                sizeAndPositionControl(2, Size[0], Size[1], iRightPos + Size[0] + INTERCLEARANCE, iOffsetTop + (Size[1] * 2) + 4);
                sizeAndPositionControl(3, Size[0], Size[1], iRightPos, this.camViewArray[2].Top);
                sizeAndPositionControl(4, Size[0], Size[1], iLeftPos, iOffsetTop + (Size[1] * 2) + 4);
                // The large slot is two cells plus the 2-pixel gap in each direction, so its edges
                // line up with the small slots around it.
                sizeAndPositionControl(5, (Size[0] * 2) + 2, (Size[1] * 2) + 2, (this.Width - (Size[0] * 3)) / 2 + CLEARANCE, iOffsetTop);

                if (bShowPanel.Equals(true))
                {
                    l1.Left = this.camViewArray[0].Left + Size[0] + CLEARANCE * 3;
                    l1.Top = this.camViewArray[0].Top + Size[1] / 2;
                    l2.Left = this.camViewArray[0].Left + Size[0] + CLEARANCE * 3;
                    l2.Top = this.camViewArray[1].Top + Size[1] / 2;
                    l3.Left = this.camViewArray[2].Left + Size[0] / 2;
                    l3.Top = this.camViewArray[2].Top + Size[1] + CLEARANCE * 2;
                    l4.Left = this.camViewArray[3].Left + Size[0] / 2;
                    l4.Top = this.camViewArray[3].Top + Size[1] + CLEARANCE * 2;
                    l5.Left = this.camViewArray[4].Left + Size[0] / 2;
                    l5.Top = this.camViewArray[4].Top + Size[1] + CLEARANCE * 2;
                }

                // The five-slot panel is aligned with the large slot's left edge, and the interval
                // box shows the current interval in seconds, for example 5000 ms as "5".
                panelSixCamera.Left = this.camViewArray[5].Left;
                int iInt = iInterval / SECOND;
                cmbInterval.Text = iInt.ToString();
            }
            bCreate = false;
        }

        /// <summary>
        /// A 3x3 grid filled row by row. Each row's first slot is placed below the row above, and
        /// the others are placed right of their neighbour.
        /// </summary>
        private void nineCamera()
        {
            System.Diagnostics.Debug.WriteLine("Inside nineCamera");
            int[] Size = findSize(this.Width / 3, (this.miControlDrawHeight - 2) / 3, CLEARANCE);

            sizeAndPositionControl(0, Size[0], Size[1], (this.Width - (Size[0] * 3)) / 2 + CLEARANCE, (this.miControlDrawHeight - (Size[1] * 3)) / 2 + CLEARANCE);
            sizeAndPositionControl(1, Size[0], Size[1], this.camViewArray[0].Left + Size[0] + INTERCLEARANCE, this.camViewArray[0].Top);
            sizeAndPositionControl(2, Size[0], Size[1], this.camViewArray[1].Left + Size[0] + INTERCLEARANCE, this.camViewArray[0].Top);
            sizeAndPositionControl(3, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[0].Top + Size[1] + INTERCLEARANCE);
            sizeAndPositionControl(4, Size[0], Size[1], this.camViewArray[0].Left + Size[0] + INTERCLEARANCE, this.camViewArray[3].Top); ;
            sizeAndPositionControl(5, Size[0], Size[1], this.camViewArray[1].Left + Size[0] + INTERCLEARANCE, this.camViewArray[3].Top);
            sizeAndPositionControl(6, Size[0], Size[1], this.camViewArray[0].Left, this.camViewArray[3].Top + Size[1] + INTERCLEARANCE);
            sizeAndPositionControl(7, Size[0], Size[1], this.camViewArray[0].Left + Size[0] + INTERCLEARANCE, this.camViewArray[6].Top);
            sizeAndPositionControl(8, Size[0], Size[1], this.camViewArray[1].Left + Size[0] + INTERCLEARANCE, this.camViewArray[6].Top);
            bCreate = false;
        }

        /// <summary>
        /// Switches to 16:9 when the wide variant is asked for and the default ratio is in use,
        /// then lays out 3 rows by 4 columns.
        /// </summary>
        private void twelveCamera(bool pbWide)
        {
            if (pbWide.Equals(true) &&
                XASPECT.Equals(DEFXASPECT) &&
                YASPECT.Equals(DEFYASPECT))
            {
                XASPECT = WIDEXASPECT;
                YASPECT = WIDEYASPECT;
            }
            addCameras((short)12, 3, 4);
        }

        private void sixteenCamera()
        {
            addCameras((short)16);
        }

        private void twentyFiveCameras()
        {
            addCameras((short)25);
        }

        private void thirtySixCameras()
        {
            addCameras((short)36);
        }

        /// <summary>
        /// Square grid whose side is the rounded square root of the slot count, so 16, 25 and 36
        /// give 4, 5 and 6. Slots fill row by row. In later rows, the first column is placed below
        /// the cell above it. Other cells take Left from the cell above and Top from their left
        /// neighbour. For example, with 16 slots, slot 5 takes slot 1's Left and slot 4's Top.
        /// </summary>
        private void addCameras(short numCams)
        {
            System.Diagnostics.Debug.WriteLine("Inside AddCameras(numCams), NumCams =" + numCams);
            int[] Size;
            short Count1, Count2, CamCount;
            int SquareRoot = Convert.ToInt32(Math.Sqrt((double)numCams));
            int iRows = Convert.ToInt32(Math.Sqrt((double)numCams));
            Size = findSize(this.Width / SquareRoot, this.miControlDrawHeight / SquareRoot, CLEARANCE);
            Count1 = 0;
            CamCount = 0;
            // First Camera(Index=0) view is at the upper-left corner.
            sizeAndPositionControl(Count1, Size[0], Size[1], (this.Width - (Size[0] * iRows)) / 2 + CLEARANCE, (this.miControlDrawHeight - (Size[1] * iRows)) / 2 + CLEARANCE);
            Count2 = 1;
            // This loop displays other (nRows-1) views in row 1.
            while (Count2 < iRows)
            {
                CamCount = (short)(CamCount + 1);
                sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[(int)Count2 - 1].Left + Size[0] + INTERCLEARANCE, this.camViewArray[(int)Count2 - 1].Top);
                Count2++;
            }
            Count1 = 1;

            // Controls row 2 till nRows-1.-reflects the dispaly ontop of it.
            while (Count1 < iRows)
            {
                Count2 = 0;

                while (Count2 < iRows)
                {
                    CamCount = (short)(CamCount + 1);
                    if (Count2 == 0)
                    {
                        sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[((int)Count1 - 1) * (int)iRows + (int)Count2].Left, this.camViewArray[((int)Count1 - 1) * (int)iRows + (int)Count2].Top + Size[1] + INTERCLEARANCE);
                    }
                    else
                    {
                        sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[((int)Count1 - 1) * (int)iRows + (int)Count2].Left, this.camViewArray[(int)Count1 * (int)iRows + ((int)Count2 - 1)].Top);
                    }
                    Count2++;
                }
                Count1++;
            }

            bCreate = false;
        }

        /// <summary>
        /// Same row-by-row placement for a rows-by-columns grid. For example, 12 slots as 3 by 4
        /// put slot 6 at slot 2's Left and slot 5's Top.
        /// </summary>
        private void addCameras(short numCams, int piTotalRows, int piTotalCols)
        {
            System.Diagnostics.Debug.WriteLine("Inside AddCameras(numCams,Rows,Cols), NumCams =" + numCams);
            int[] Size;
            short Count1, Count2, CamCount;            
            Size = findSize(this.Width / piTotalCols, this.miControlDrawHeight / piTotalRows, CLEARANCE);
            Count1 = 0;
            CamCount = 0;
            // First Camera(Index=0) view is at the upper-left corner.
            sizeAndPositionControl(Count1, Size[0], Size[1], (this.Width - (Size[0] * piTotalCols)) / 2 + CLEARANCE, (this.miControlDrawHeight - (Size[1] * piTotalRows)) / 2 + CLEARANCE);
            Count2 = 1;
            // This loop displays other (nCols-1) views in row 1.
            while (Count2 < piTotalCols)
            {
                CamCount = (short)(CamCount + 1);
                sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[Count2 - 1].Left + Size[0] + INTERCLEARANCE, this.camViewArray[Count2 - 1].Top);
                Count2++;
            }
            Count1 = 1;

            // Controls row 2 till nRows-1.-reflects the dispaly ontop of it.
            while (Count1 < piTotalRows)
            {
                Count2 = 0;

                while (Count2 < piTotalCols)
                {
                    CamCount = (short)(CamCount + 1);
                    if (Count2 == 0)
                    {
                        sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[((int)Count1 - 1) * piTotalCols + Count2].Left, this.camViewArray[((int)Count1 - 1) * piTotalCols + Count2].Top + Size[1] + INTERCLEARANCE);
                    }
                    else
                    {
                        sizeAndPositionControl(CamCount, Size[0], Size[1], this.camViewArray[((int)Count1 - 1) * piTotalCols + Count2].Left, this.camViewArray[Count1 * piTotalCols + (Count2 - 1)].Top);
                    }
                    Count2++;
                }
                Count1++;
            }
            bCreate = false;
        }

        public void init(short pnSlotNo,
                         string protocolStr,
                         string userNameStr,
                         string userPasswdStr,
                         string vzIPAddr,
                         string camIndex,
                         string camNameStr,
                         string camBrandStr,
                         string vzNameStr,
                         string camModelStr,
                         short camFPS,
                         string camCategory,
                         bool bPTZ,
                         bool pbUseImgAccl,
                         bool pbMegaPixelCamera,
                         int piFishEyeCam,
                         System.Drawing.Icon icoApplIcon,
                         CommonLib.VideoCodec CameraCodec, 
                         CommonLib.PlayerMode Mode)
        {
            this.bZerverConnFound = false;

            this.camViewArray[pnSlotNo].init(((protocolStr.Equals("https://")) ? true : false),
                                             userNameStr,
                                             userPasswdStr,
                                             vzIPAddr,
                                             camIndex,
                                             camNameStr,
                                             camBrandStr,
                                             vzNameStr,
                                             camModelStr,
                                             (int)camFPS,
                                             (bPTZ) ? PelneMex.CommonLib.EPtzType.Optical : PelneMex.CommonLib.EPtzType.None,
                                             pbUseImgAccl,
                                             pbMegaPixelCamera,
											 piFishEyeCam,
                                             CameraCodec,
                                             Mode);
           
            this.camViewArray[pnSlotNo].CAM_CATEGORY = camCategory;

            this.camViewArray[pnSlotNo].APPL_ICON = icoApplIcon;
            slotCategory[pnSlotNo] = camCategory;
            resetTrackBar();
        }

        /// <summary>
        /// Moves the track bar back to its minimum and removes all event marks.
        /// </summary>
        private void resetTrackBar()
        {
            this.EventsColorTrackBar.Value = EventsColorTrackBar.Minimum;
            this.EventsColorTrackBar.clearEventPoints();
        }

        /// <summary>
        /// The per-slot getters and setters from here on act only when the slot is below the layout
        /// count. Otherwise getters return a neutral value (null, -1 or false) and setters do
        /// nothing.
        /// </summary>
        public string getSlotCategory(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].CAM_CATEGORY;
            }
            return null;
        }

        public void setSlotCategory(short pnSlotNo, string psCategory)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {

                camViewArray[pnSlotNo].CAM_CATEGORY = psCategory;
            }
        }

        public void getBorderVisible(short pnSlotNo)
        {
        }

        public void setBorderVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera &&
                camViewArray.Count > pnSlotNo)
            {
                camViewArray[pnSlotNo].setBorderVisible(pbVisible);
            }
        }

        public void setBorderColor(short pnSlotNo, Color pColor)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].BORDER_COLOR = pColor;
            }
        }

        public short getCAM_FPS(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].CAM_FPS;
            }
            return -1;
        }

        public bool getLockStatus(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].getLockStatus();
            }
            return false;
        }

        public void setLockStatus(short pnSlotNo, bool pbLocked)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setLockStatus(ref pbLocked);
            }
        }

        public string getCAM_REC_STATUS(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].CAM_REC_STATUS;
            }
            return null;
        }

        public void setCAM_LOCAL_REC_STATUS(short pnSlotNo, string psCAM_LOCAL_REC_STATUS)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].CAM_LOCAL_REC_STATUS = psCAM_LOCAL_REC_STATUS;
            }
        }

        public string getCAM_LOCAL_REC_STATUS(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].CAM_LOCAL_REC_STATUS;
            }
            return null;
        }

        public void setCAM_REC_STATUS(short pnSlotNo, string psCAM_REC_STATUS)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].CAM_REC_STATUS = psCAM_REC_STATUS;
            }
        }

        public bool getCurrTimeVisible(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].getCurrTimeVisibility();
            }
            return false;
        }

        public void setCurrTimeVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setCurrTimeVisible(ref pbVisible);
            }
        }

        public string getPROTOCOL(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                // Maps the control's encryption flag back to the scheme string that init and
                // setPROTOCOL accept.
                return (!camViewArray[pnSlotNo].Encrypted) ? "http://" : "https://";
            }
            return null;
        }

        public void setPROTOCOL(short pnSlotNo, string psPROTOCOL)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].Encrypted = (psPROTOCOL.Equals("https://")) ? true : false;
            }
        }

        public short getViewerType(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].getViewerType();
            }
            return -1;
        }

        /// <summary>
        /// Only slots whose codec is MJPEG accept a viewer type change; other slots keep their
        /// viewer.
        /// </summary>
        public void setViewerType(short pnSlotNo, short pnViewerType)
        {
            if (pnSlotNo < (int)enumTotalCamera &&
                camViewArray[pnSlotNo].CurrVideoCodec == CommonLib.VideoCodec.MJPEG)
            {
                camViewArray[pnSlotNo].setViewerType(pnViewerType);
            }
        }

        public void switchToLive(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                this.camViewArray[pnSlotNo].switchToLive();
            }
        }

        public void openFile(short pnSlotNo, String strFileName)
        {
        }

        public void getRecStatusVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].getVZRecStatusVisibility();
            }
        }

        public void setRecStatusVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setRecStatusVisible(ref pbVisible);
            }
        }

        public void getLocalRecStatusVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].getLocalRecStatusVisibility();
            }
        }

        public void setLocalRecStatusVisible(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setLocalRecStatusVisible(ref pbVisible);
            }
        }

        public void showSlotNumber(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                // The number drawn on the slot is one-based, so slot index 0 shows 1.
                camViewArray[pnSlotNo].SlotNumber = (pnSlotNo + 1);
                camViewArray[pnSlotNo].showSlotNumber(pbVisible);
            }
        }

        public void showCamModelOnStatus(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].showCamModelOnStatusBar(pbVisible);
            }
        }

        public void showVzNameOnStatus(short pnSlotNo, bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].showNvrNameOnStatusBar(pbVisible);
            }
        }

        public void setStatusTxtBoxVisible(short pnSlotNo ,bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setStatusBarVisible(ref pbVisible);
            }
        }

        public void setPTZMode(short pnSlotNo, bool bPTZ)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                if(bPTZ.Equals(true))
                {
                    camViewArray[pnSlotNo].CAM_PTZ_TYPE = PelneMex.CommonLib.EPtzType.Optical;
                }
                else
                {
                    camViewArray[pnSlotNo].CAM_PTZ_TYPE = PelneMex.CommonLib.EPtzType.None;
                }
            }
        }

        public void setLockStatusVisible(short pnSlotNo,bool pbVisible)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setLockStatusVisible(ref pbVisible);
            }
        }

        public void downSampleVideoInSlot(short pnSlotNo, bool pbDownSample, int piDownsampleWidth)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].downSampleVideo(pbDownSample, piDownsampleWidth);
            }
        }

        public void setRecordStatusTxt(short pnSlotNo, String sStatusTxt)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setRecordStatusTxt(ref sStatusTxt);
            }
        }

        public void setLocalRecordStatusTxt(short pnSlotNo, String sStatusTxt)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].setLocalRecordStatusTxt(ref sStatusTxt);
            }
        }

        public String getStatusText(short pnSlotNo)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[pnSlotNo].STATUSBAR_TXT;
            }
            return null;
        }

        public void setStatusText(short pnSlotNo, String strStatusTxt)
        {
            if (pnSlotNo < (int)enumTotalCamera)
            {
                camViewArray[pnSlotNo].changeStatusBarText(ref strStatusTxt);
            }
        }

        /// <summary>
        /// The name and address getters return "" both for out-of-range slots and when reading the
        /// control throws.
        /// </summary>
        public string getZerverIP(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    return camViewArray[psiSlotNo].NVR_IPADDR;
                }
            }
            catch { return ""; }
            return "";
        }

        public String getZerverName(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    return camViewArray[psiSlotNo].NVR_NAME;
                }
            }
            catch { return ""; }
            return "";
        }

        /// <summary>
        /// Returns the PTZ type's numeric enum value, or -1 when the slot is out of range or
        /// reading it fails.
        /// </summary>
        public int getPTZStatus(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    // This returns the enum's numeric value.
                    return (int)camViewArray[psiSlotNo].CAM_PTZ_TYPE;
                }
            }
            catch { return -1; }
            return -1;
        }

        public String getCamName(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    return camViewArray[psiSlotNo].CAM_NAME;
                }
            }
            catch { return ""; }
            return "";
        }

        /// <summary>
        /// CAM_INDEX is stored as text; a missing or non-numeric value makes the parse fail, which
        /// returns -1.
        /// </summary>
        public int getCamIndex(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    return int.Parse(camViewArray[psiSlotNo].CAM_INDEX);
                }
            }catch { return -1; }
            return -1;
        }

        public void setAlertAudioFile(short psiSlotNo, string pstrFileName)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].ALERT_AUDIO_FILE = pstrFileName;
            }
        }

        /// <summary>
        /// The three sound methods differ only in the flag pair they pass: stop uses (false, true),
        /// play once (false, false) and loop (true, false).
        /// </summary>
        public void stopAlertSound(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].playAlertSound(false, true);
            }
        }

        public void playAlertSound(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].playAlertSound(false, false);
            }
        }

        public void playAlertSoundInLoop(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].playAlertSound(true, false);
            }
        }

        public void setAlertImage(short psiSlotNo, string pimgAlert)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].ALERT_IMAGE = pimgAlert;
            }
        }

        /// <summary>
        /// Starting or stopping an alert also shows or hides the slot's alert text; acknowledging
        /// hides it too.
        /// </summary>
        public void showAlert(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].showAlert();
                setAlertTextVisible(psiSlotNo, true);
            }
        }

        public void stopAlert(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].stopAlert();
                setAlertTextVisible(psiSlotNo, false);
            }
        }

        public void setAlertTime(short psiSlotNo, DateTime psdAlertTime)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].setAlertTime(psdAlertTime);
            }
        }

        public void doAckAlert(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].doAckAlert();
                setAlertTextVisible(psiSlotNo, false);
            }
        }

        public void doAckAllAlerts()
        {
            for (int i = 0; i < (int)enumTotalCamera; i++)
            {
                doAckAlert((short)i);
            }
        }

        /// <summary>
        /// Stops every slot's alert by indexing the array directly, without the per-slot range
        /// check.
        /// </summary>
        public void stopAllAlerts()
        {
            for (int i = 0; i < (int)enumTotalCamera; i++)
            {
                camViewArray[i].stopAlert();
                setAlertTextVisible((short)i, false);
            }
        }

        [Description("stop Blinking Border on this slot")]
        public void showBlinkBorder(short psiSlotNo, bool pbIsVisible)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].showBlinkBorder(pbIsVisible);
            }
        }

        public Bitmap getTridentMJPGImage(short piSlotNo)
        {
            if (piSlotNo < (int)enumTotalCamera)
            {
                return camViewArray[piSlotNo].getCurrentDispFrame();
            }
            return null;
        }

        /// <summary>
        /// Bounded by the event id array's length rather than the layout count.
        /// </summary>
        public String getEventId(short piSlotNo)
        {
            if (piSlotNo < ArrStrEventId.Length)
            {
                return ArrStrEventId[piSlotNo];
            }
            return null;
        }

        public void setEventId(short piSlotNo, string pstrEventId)
        {
            if (piSlotNo < ArrStrEventId.Length)
            {
                ArrStrEventId[piSlotNo] = pstrEventId;
                if (alEventLabelList != null && piSlotNo < alEventLabelList.Count)
                    ((Label)alEventLabelList[piSlotNo]).Text = pstrEventId;
            }
        }

        public String getCameraUrl(short pnSlotNo)
        {
            return this.camViewArray[pnSlotNo].CAM_URL;
        }

        /// <summary>
        /// Loads the source slot's camera into the destination and starts it. The destination is
        /// cleared first and re-initialised with every connection and display setting of the
        /// source, and the source's playback start time is copied. The copy happens only when the
        /// source's address differs from the empty string.
        /// </summary>
        public void copySlot(short siSrcSlot, short siDestSlot)
        {
            String strEmptyAddr = "";
            openCamCtrl.openCameraCtrl camCtrl = this.camViewArray[siSrcSlot];
            if (camCtrl.NVR_IPADDR != strEmptyAddr)
            {
                this.camViewArray[siDestSlot].clearCamera();
                this.camViewArray[siDestSlot].init(camCtrl.Encrypted,
                                                   camCtrl.USER_NAME,
                                                   camCtrl.USER_PASSWD,
                                                   camCtrl.NVR_IPADDR,
                                                   camCtrl.CAM_INDEX,
                                                   camCtrl.CAM_NAME,
                                                   camCtrl.CAM_BRAND,
                                                   camCtrl.NVR_NAME,
                                                   camCtrl.CAM_MODEL_NAME,
                                                   camCtrl.CAM_FPS,
                                                   camCtrl.CAM_PTZ_TYPE,
                                                   camCtrl.USE_IPP,
                                                   camCtrl.MEGAPIXEL_CAMERA,
                                                   camCtrl.FISHEYECAM,
                                                   camCtrl.CurrVideoCodec,
                                                   camCtrl.CurrPlayerMode);
                this.camViewArray[siDestSlot].PLAYBK_STARTTIME = camCtrl.PLAYBK_STARTTIME;
                this.camViewArray[siDestSlot].playVideo();
            }
        }
        private void setAlertTextAllSlots(string strMessage)
        {
            for (short slot = 0; slot < (int)enumTotalCamera; slot++)
            {
                setAlertText(slot, strMessage);
            }
        }

        private void setAlertTextVisibleAllSlots(bool isVisible)
        {
            for (short slot = 0; slot < (int)enumTotalCamera; slot++)
            {
                setAlertTextVisible(slot, isVisible);
            }
        }

        private void setAlertFontAllSlots(Font alertFont)
        {
            for (short slot = 0; slot < (int)enumTotalCamera; slot++)
            {
                setAlertFont(slot, alertFont);
            }
        }

        private void setAlertTextColorAllSlots(Color alertTxtColor)
        {
            for (short slot = 0; slot < (int)enumTotalCamera; slot++)
            {
                setAlertTextColor(slot, alertTxtColor);
            }
        }

        /// <summary>
        /// These per-slot alert text methods do not check the slot against the layout count.
        /// </summary>
        public void setAlertTextVisible(short psiSlotNo, bool isVisible)
        {
            camViewArray[psiSlotNo].setAlertTextVisible(isVisible);
        }

        public void setAlertText(short psiSlotNo, String alertTxt)
        {
            camViewArray[psiSlotNo].setAlertText(alertTxt);
        }

        public void setAlertFont(short psiSlotNo, Font alertFont)
        {
            camViewArray[psiSlotNo].setAlertFont(alertFont);
        }

        public void setAlertTextColor(short psiSlotNo, Color alertTxtColor)
        {
            camViewArray[psiSlotNo].setAlertTextColor(alertTxtColor);
        }

        public void setToolBarHover(short psiSlotNo, bool bHover)
        {
            camViewArray[psiSlotNo].setToolBarHover(bHover);
        }
        public void setAllToolBarHover(bool bHover)
        {
            for (short psiSlotNo = 0; psiSlotNo < (int)enumTotalCamera; psiSlotNo++)
            {
                this.setToolBarHover(psiSlotNo, bHover);
            }
        }

        /// <summary>
        /// Starts one slot's video. When that slot is current and updateRemoteControl is true, it
        /// also refreshes the remote control. The connection flag is set even when the slot is out
        /// of range, and errors are logged.
        /// </summary>
        public void showVideo(short psiSlotNo, bool updateRemoteControl)
        {
            bZerverConnFound = true;
            try
            {
                if (psiSlotNo < (int)enumTotalCamera &&
                    camViewArray.Count > psiSlotNo)
                {
                    camViewArray[psiSlotNo].playVideo();
                    if (CurrSlotNo == psiSlotNo)
                    {
                        if (updateRemoteControl)
                        {
                            this.setRemoteControlParams();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                logError("showVideo", ex);
            }
        }

        /// <summary>
        /// Thread entry point: the slot number is taken from the running thread's name.
        /// </summary>
        private void showVideoInSlotThread()
        {
            showVideo(Int16.Parse(Thread.CurrentThread.Name));
        }

        public void showVideo(short psiSlotNo)
        {
            showVideo(psiSlotNo, true);
        }

        public void setUseDispose(short psiSlotNo, bool bUseDispose)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].USE_DISPOSE = bUseDispose;
            }
        }

        public void setUseDispose(bool bUseDispose)
        {
            try
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    setUseDispose(i, bUseDispose);
                }
            }
            catch (Exception ex)
            {
                logError("setUseDispose", ex);
            }
        }

        private void setVideoStatusText(short psiSlotNo, string strMessage)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].setVideoStatusText(strMessage);
                camViewArray[psiSlotNo].Refresh();
            }
        }

        /// <summary>
        /// For playlist, recorded and file playback, pbPausePlayback pauses at normal speed instead
        /// of stopping. Live and any other mode always stop.
        /// </summary>
        public void stopVideo(short pnSlotNo, bool pbPausePlayback)
        {
            try
            {
                if (pnSlotNo < (int)enumTotalCamera &&
                    camViewArray.Count > pnSlotNo)
                {
                    switch (camViewArray[pnSlotNo].CurrPlayerMode)
                    {
                        case CommonLib.PlayerMode.FromPlaylist:
                        case CommonLib.PlayerMode.RecVideo:
                        case CommonLib.PlayerMode.FromFile:
                            {
                                if (pbPausePlayback.Equals(true))
                                {
                                    camViewArray[pnSlotNo].issuePlaybackCommand(PelneMex.CommonLib.PlaybackCmd.Pause,
                                                                                PelneMex.CommonLib.PlaybackSpeed.SpeedNormal);
                                }
                                else
                                {
                                    camViewArray[pnSlotNo].stopVideo();
                                }
                                break;
                            }
                        case CommonLib.PlayerMode.Live:
                            {
                                this.camViewArray[pnSlotNo].stopVideo();
                                break;
                            }
                        default:
                            {
                                this.camViewArray[pnSlotNo].stopVideo();
                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                logError("stopLiveVideo", ex);
            }
        }

        public void resetSlot(short psiSlotNo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].clearCamera();
            }
        }

        public void displayMessage(short pnSlotNo)
        {
            this.camViewArray[pnSlotNo].showNotLoggedInMsg();
        }

        /// <summary>
        /// Clears the video status text on every slot of the layout.
        /// </summary>
        public void clearTridentMPJGMsg()
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                clearVideoStatusText(i);
            }
        }

        /// <summary>
        /// Checks against the array's Count rather than the layout count.
        /// </summary>
        public void clearVideoStatusText(short pnSlotNo)
        {
            if (camViewArray != null               &&
                camViewArray.Count > pnSlotNo)
            {
                camViewArray[pnSlotNo].clearVideoStatusText();
            }
        }

        public void printContents(short pnSlotNo)
        {
            camViewArray[pnSlotNo].printContents();
        }

        /// <summary>
        /// Turns the button for source slot 0-4 red; any other value changes nothing.
        /// </summary>
        private void selectButton(int piCurrCam)
        {
            switch (piCurrCam)
            {
                case 0:
                    btnSlot1.BackColor = System.Drawing.Color.Red;
                    break;
                case 1:
                    btnSlot2.BackColor = System.Drawing.Color.Red;
                    break;
                case 2:
                    btnSlot3.BackColor = System.Drawing.Color.Red;
                    break;
                case 3:
                    btnSlot4.BackColor = System.Drawing.Color.Red;
                    break;
                case 4:
                    btnSlot5.BackColor = System.Drawing.Color.Red;
                    break;
            }
        }

        private void unSelectButtons()
        {
            btnSlot1.BackColor = System.Drawing.Color.LightSteelBlue;
            btnSlot2.BackColor = System.Drawing.Color.LightSteelBlue;
            btnSlot3.BackColor = System.Drawing.Color.LightSteelBlue;
            btnSlot4.BackColor = System.Drawing.Color.LightSteelBlue;
            btnSlot5.BackColor = System.Drawing.Color.LightSteelBlue;
        }

        private void enableButtons(bool pbEnable)
        {
            btnSlot1.Enabled = pbEnable;
            btnSlot2.Enabled = pbEnable;
            btnSlot3.Enabled = pbEnable;
            btnSlot4.Enabled = pbEnable;
            btnSlot5.Enabled = pbEnable;
        }

        /// <summary>
        /// Slot buttons "1" to "5" copy source slot 0 to 4 into the large slot 5. The clicked
        /// button turns red, the previous source's border is cleared, and the new source gets a red
        /// border.
        /// </summary>
        private void btnSlot_Click(object sender, EventArgs e)
        {
            try
            {
                unSelectButtons();
                ((Button)sender).BackColor = System.Drawing.Color.Red;

                if (iCurrSixthSlot != -1)
                {
                    // Reset the border visiblity of previous Slot
                    setBorderVisible(false);
                }
                switch (Int16.Parse(((Button)sender).Text))
                {
                    case 1: iCurrSixthSlot = 0;
                        copySlot(0, 5);
                        break;
                    case 2: iCurrSixthSlot = 1;
                        copySlot(1, 5);
                        break;
                    case 3: iCurrSixthSlot = 2;
                        copySlot(2, 5);
                        break;
                    case 4: iCurrSixthSlot = 3;
                        copySlot(3, 5);
                        break;
                    case 5: iCurrSixthSlot = 4;
                        copySlot(4, 5);
                        break;
                }
                setBorderVisible((short)iCurrSixthSlot, true);
                setBorderColor((short)iCurrSixthSlot, System.Drawing.Color.Red);

            }
            catch (Exception ex)
            {
                showError("btnSlot_Click", ex);
            }
        }

        public bool IsFiveCam()
        {
            return bFiveCam;
        }

        /// <summary>
        /// Each tick highlights and copies the current source into slot 5 and marks it with a red
        /// border, then moves to the next source. btnOn_Click starts at 0, so the sequence is 0, 1,
        /// 2, 3, 4 and then back to 0 through % 5.
        /// </summary>
        private void TimerAutoSwitch_Tick(object sender, EventArgs e)
        {
            unSelectButtons();
            selectButton(iCurrSixthSlot);

            setBorderVisible(false);
            copySlot((short)iCurrSixthSlot, 5);
            setBorderVisible((short)iCurrSixthSlot, true);
            setBorderColor((short)iCurrSixthSlot, System.Drawing.Color.Red);

            iCurrSixthSlot = (iCurrSixthSlot + 1) % 5;
        }

        /// <summary>
        /// Starts auto-switching from slot 0 and disables the manual slot buttons and the ON button
        /// until OFF is pressed.
        /// </summary>
        private void btnOn_Click(object sender, EventArgs e)
        {
            enableButtons(false);
            iCurrSixthSlot = 0;
            TimerAutoSwitch.Start();
            btnOn.BackColor = System.Drawing.Color.LightGreen;
            btnOn.Enabled = false;
            btnOff.BackColor = System.Drawing.Color.LightSteelBlue;
        }

        private void btnOff_Click(object sender, EventArgs e)
        {
            enableButtons(true);
            TimerAutoSwitch.Stop();
            btnOn.BackColor = System.Drawing.Color.LightSteelBlue;
            btnOn.Enabled = true;
            btnOff.BackColor = System.Drawing.Color.Red;
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            // clear the contents of the 6th slot.
            camViewArray[5].clearCamera();

        }

        /// <summary>
        /// The selected item is a whole number of seconds, for example "12" gives 12000 ms for the
        /// timer.
        /// </summary>
        private void cmbInterval_SelectedIndexChanged(object sender, EventArgs e)
        {
            iInterval = Int32.Parse(cmbInterval.Text) * SECOND;
            TimerAutoSwitch.Interval = iInterval;
        }
        #endregion

        private void ViewControl_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            bMouseDown = true;
        }

        private void ViewControl_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }

        public void setMivibexCtrlBackColor(Color pColor)
        {
            try
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    camViewArray[i].setVideoCtrlBackColor(pColor);
                    camViewArray[i].BackColor = pColor;
                }
            }
            catch (Exception ex)
            {
                showError("setMivibexCtrlBackColor", ex);
            }
        }

        public void ShowButtons(bool bHoverToolbar, bool bFullScreen, bool bCameraControl, bool bPanic, bool bInstPlayback, bool bFishEye, bool bPTZButtons, bool bShowSearchPlaybackTimeControls)
        {
            try
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    ShowButtonsOnSlot(i, bHoverToolbar, bFullScreen, bCameraControl, bPanic, bInstPlayback, bFishEye, bPTZButtons, bShowSearchPlaybackTimeControls);
                }
            }
            catch (Exception ex)
            {
                showError("ShowButtons", ex);
            }
        }

        public void ShowButtonsOnSlot(short iSlotNo, bool bHoverToolbar, bool bFullScreen, bool bCameraControl, bool bPanic, bool bInstPlayback, bool bFishEye, bool pbPTZButtons, bool bShowSearchPlaybackTimeControls)
        {
            try
            {
                camViewArray[iSlotNo].showButtons(bHoverToolbar, bFullScreen, bCameraControl, bPanic, bInstPlayback, bFishEye, pbPTZButtons, bShowSearchPlaybackTimeControls, true);
            }
            catch (Exception ex)
            {
                showError("ShowButtonsOnSlot", ex);
            }
        }

        /// <summary>
        /// Keeps the five-slot panel, its labels and the status label on the control's background
        /// colour.
        /// </summary>
        private void ViewControl_BackColorChanged(object sender, System.EventArgs e)
        {
            panelSixCamera.BackColor = this.BackColor;
            l1.BackColor = this.BackColor;
            l2.BackColor = this.BackColor;
            l3.BackColor = this.BackColor;
            l4.BackColor = this.BackColor;
            l5.BackColor = this.BackColor;
            lblStatus.BackColor = this.BackColor;
        }

        private void ViewControl_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            bMouseDown = false;
        }


        /// <summary>
        /// Applies the same search window to every slot without a recording destination; the
        /// per-slot overload builds the start DateTime.
        /// </summary>
        public void setSearchParams(int piYear, int piMonth, int piDay,
                              int piHour, int piMin, int piSec,
                              DateTime pdtEndTime)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setSearchParams(i, piYear, piMonth, piDay, piHour, piMin, piSec, pdtEndTime, "");
            }
        }

        public void setSearchParams(DateTime StartTime, DateTime EndTime,String RecordDest)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setSearchParams(i, StartTime.Year, StartTime.Month, StartTime.Day, StartTime.Hour, StartTime.Minute, StartTime.Second, EndTime, RecordDest);
            }
        }

        /// <summary>
        /// Fetches events for one slot's camera between its playback start and end from the
        /// remoting server. It stores each event as whole seconds after the start and marks them
        /// orange on the track bar. For example, start 10:00:00 and an event at 10:03:20 give mark
        /// 200. A failed connection or query is logged and leaves the bar reset.
        /// </summary>
        public void executeDBQueryForSearchParams(short psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera &&
                    mRemotingInfo != null)
                {
                    LocalManager lManager = null;
                    try
                    {
                        lManager = new LocalManager(mRemotingInfo.ipAddress, int.Parse(mRemotingInfo.portNumber), null, 0);
                    }catch(Exception ex)
                    {
                        logError("executeDBQuery", ex);
                        return;
                    }
                    DateTime eventTime;
                    List<int> lstCam = new List<int>();
                    lstCam.Add(Convert.ToInt32(camViewArray[psiSlotNo].CAM_INDEX));
                    List<VZAlert> lstVZAlerts = lManager.getEventsResultSortedList(new VZEventQuery(camViewArray[psiSlotNo].NVR_IPADDR, camViewArray[psiSlotNo].PLAYBK_STARTTIME, camViewArray[psiSlotNo].PLAYBK_ENDTIME, lstCam, (List<EventCategory>)null, true));

                    this.resetTrackBar();
                    
                    if (0 < lstVZAlerts.Count)
                    {
                        this.mSlotEventsList[psiSlotNo] = new List<DateTime>();
                        this.mEventPointsList[psiSlotNo] = new List<Point>();
                        this.mEventPtValuesList[psiSlotNo] = new List<int>();

                        for (int i = 0; i < lstVZAlerts.Count; i++)
                        {
                            eventTime = lstVZAlerts[i].getAlertTime();
                            TimeSpan timeSpan = eventTime.Subtract(camViewArray[psiSlotNo].PLAYBK_STARTTIME);
                            this.mEventPtValuesList[psiSlotNo].Add((int)timeSpan.TotalSeconds);
                        }
                        EventsColorTrackBar.setEventPoints(this.mEventPtValuesList[psiSlotNo].ToArray(), Color.Orange);
                    }
                    else
                    {
                        this.resetTrackBar();
                    }
                }
            }
            catch (Exception ex)
            {
                logError("executeDBQuery", ex);
            }
        }

        /// <summary>
        /// Sets one slot's search window, passing the recording destination only when it is
        /// non-empty. The start and end are also recorded in mSearchTimesList, which the track bar
        /// uses to convert between seconds and times.
        /// </summary>
        public void setSearchParams(short psiSlotNo, int piYear, int piMonth, int piDay,
                              int piHour, int piMin, int piSec,
                              DateTime pdtEndTime,
                              string RecordingDest)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                DateTime dtStart = new DateTime(piYear, piMonth, piDay, piHour, piMin, piSec);

                if ((RecordingDest != null) &&
                    (RecordingDest != ""))
                {
                    /**
                     * Special playback case if Recording Date was not displayed first hence adding the Time of Search
                     * to the recording Date to get the Start Time of the Playback
                     */
                    camViewArray[psiSlotNo].setSearchParams(dtStart, pdtEndTime, RecordingDest);
                }
                else
                {
                    camViewArray[psiSlotNo].setSearchParams(piYear, piMonth, piDay, piHour, piMin, piSec, pdtEndTime);
                }
                
                mSearchTimesList[psiSlotNo].PLAYBACK_START_TIME = dtStart;
                mSearchTimesList[psiSlotNo].PLAYBACK_END_TIME = pdtEndTime;
            }
        }

        public void showLiveOnPlayback(short psiSlotNo, bool bshowLiveVideo)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].showLiveOnPlayback(bshowLiveVideo);
            }
        }

        public void showLiveOnPlayback(bool bshowLiveVideo)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                showLiveOnPlayback(i, bshowLiveVideo);
            }
        }

        public void setLiveVideoConnAttempts(short psiSlotNo, int piMaxAttempts)
        {
            if (psiSlotNo < (int)enumTotalCamera)
            {
                camViewArray[psiSlotNo].setLiveVideoConnAttempts(piMaxAttempts);
            }
        }

        public void setLiveVideoConnAttempts(int piMaxAttempts)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                setLiveVideoConnAttempts(i, piMaxAttempts);
            }
        }

        public void DoFetchSpeedTestOnSlot(short psiSlotNo, bool bFetchTest)
        {
        }

        public void DoFetchSpeedTest(bool bFetchTest)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                DoFetchSpeedTestOnSlot(i, bFetchTest);
            }
        }

        /// <summary>
        /// The offset in ticks is applied to every slot in range; the camera index argument is not
        /// read here.
        /// </summary>
        public void setVZTimeOffsetForSlot(short psiSlotNo, int piCamIndex, long plOffsetInTicks)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].setNVRTimeOffset(plOffsetInTicks);
                }
            }
            catch (System.Exception exSetNVROffset)
            {
                logError("setVZTimeOffsetForSlot", exSetNVROffset);
            }
        }

        public void setVZTimeOffset(int piCamIndex, long plOffsetInTicks)
        {
            for (short i = 0; i < (int)this.enumTotalCamera; i++)
            {
                setVZTimeOffsetForSlot(i, piCamIndex, plOffsetInTicks);
            }
        }

        public void setPTZCmdForSlot(int psiSlotNo, CommonLib.PtzCmd ptzCmdEnum)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].setPTZCmd(ptzCmdEnum);
                }
            }
            catch (Exception ex)
            {
                logError("setPTZDirForSlot", ex);
            }
        }

        public void doPTZOperationForSlot(int psiSlotNo)
        {
            try
            {
                if (psiSlotNo < (int)enumTotalCamera)
                {
                    camViewArray[psiSlotNo].doPTZOperation();
                }
            }
            catch (Exception ex)
            {
                logError("doPTZOperationForSlot", ex);
            }
        }

        public void DoDispSpeedTestOnSlot(short psiSlotNo, bool bDispTest)
        {
        }

        public void DoDispSpeedTest(bool bDispTest)
        {
            for (short i = 0; i < (int)enumTotalCamera; i++)
            {
                DoDispSpeedTestOnSlot(i, bDispTest);
            }
        }

        /// <summary>
        /// Appends an exception with a timestamp and a separator line to the error log, creating
        /// the logs folder when needed. A file over 2,000,000 bytes is first copied over the old
        /// log and deleted, so one previous log is kept. Any failure while logging is swallowed.
        /// </summary>
        public static void logError(string pstrFunction, Exception ex)
        {
            StreamWriter swFile = null;

            try
            {               
                Debug.WriteLine(ex.ToString());
                String strError;

                if (Directory.Exists(AppStartupPath + "/logs").Equals(false))
                {
                    Directory.CreateDirectory(AppStartupPath + "/logs");
                }

                FileInfo fileToOpen = new FileInfo(AppStartupPath + "/logs/TVClog.log");
                if (fileToOpen.Exists.Equals(true))
                {
                    if (fileToOpen.Length > 2000000)
                    {
                        //File exceeds 2MB
                        File.Copy(fileToOpen.FullName, AppStartupPath + "/logs/TVClog_old.log", true);
                        File.Delete(fileToOpen.FullName);
                    }

                }
                strError = pstrFunction + ": " + ex.ToString();
                swFile = new StreamWriter(fileToOpen.FullName, true);
                swFile.WriteLine(DateTime.Now + "-" + strError);
                swFile.WriteLine("*****");
                swFile.Close();
                
            }
            catch
            {
                if (swFile != null)
                {
                    swFile.Close();
                }
            }
        }

        /// <summary>
        /// Same rotation and append rules as logError, for the debug log file.
        /// </summary>
        internal static void logDebugMsg(string pstrFun, string msg)
        {
            try
            {
                if (Directory.Exists(AppStartupPath + "/logs").Equals(false))
                {
                    Directory.CreateDirectory(AppStartupPath + "/logs");
                }

                FileInfo fileToOpen = new FileInfo(AppStartupPath + "/logs/TVCDebuglog.log");
                if (fileToOpen.Exists.Equals(true))
                {
                    if (fileToOpen.Length > 2000000)
                    {
                        //File exceeds 2MB
                        File.Copy(fileToOpen.FullName, AppStartupPath + "/logs/TVCDebuglog_old.log", true);
                        File.Delete(fileToOpen.FullName);
                    }
                }
                StreamWriter swFile = new StreamWriter(fileToOpen.FullName, true);
                swFile.WriteLine(DateTime.Now + "-" + pstrFun + ": " + msg);
                swFile.WriteLine("*****");
                swFile.Close();
            }
            catch
            {
                // No log. Do nothing
            }
        }


        /// <summary>
        /// Edges are excluded because all comparisons are strict. For example, a rectangle with
        /// Left 10 and Width 100 accepts x from 11 to 109.
        /// </summary>
        private bool isCursorWithinControlBounds(Rectangle r, int screenXVal, int screenYVal)
        {
            if (screenXVal > r.Left &&
                screenXVal < r.Left + r.Width &&
                screenYVal > r.Top &&
                screenYVal < r.Top + r.Height)
            { 
                return true;
            }
            return false;
        }

        public short getJoystickSelectedSlot()
        {
            return this.mCurrentJoystickSelectedSlot;
        }

        public short getJoystickHighlightedSlot()
        {
            return this.mCurrentJoystickHighlightedSlot;
        }

        public Color getHighlightSlotColor()
        {
            return this.mHighlightColor;
        }

        public void setSelectSlotColor(Color selectedColor)
        {
            this.mSelectColor = selectedColor;
        }

        public void setHighlightSlotColor(Color highlightColor)
        {
            this.mHighlightColor = highlightColor;
        }

        /// <summary>
        /// Hides every border first so only the given slot ends up outlined, in the given colour.
        /// </summary>
        public void setSlotSelected(short slotNo, Color borderColor)
        {
            this.setBorderVisible(false);
            this.setBorderColor(slotNo, borderColor);
            this.setBorderVisible(slotNo, true);
        }

        public void deselectSlots()
        {
            this.setBorderVisible(false);
            this.mCurrentJoystickSelectedSlot = -1;
            this.mCurrentJoystickHighlightedSlot = -1;
        }

        /// <summary>
        /// Zooms the selected slot's camera: a reading above 50 zooms in and anything else zooms
        /// out. Nothing happens unless the selected slot is filled.
        /// </summary>
        public void JoystickRotated(int zVal)
        {
            if (this.IsSlotFilled(this.mCurrentJoystickSelectedSlot))
            {
                String direction;
                if (zVal > 50)
                {
                    direction = "ZIN";
                    camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.ZoomIn);
                }
                else
                {
                    direction = "ZOUT";
                    camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.ZoomOut);
                }

                camViewArray[this.mCurrentJoystickSelectedSlot].JoystickRotated(zVal, direction);
            }
        }

        /// <summary>
        /// Turns the highlighted slot into the selected one and outlines it in the select colour.
        /// </summary>
        public void JoystickLeftClicked()
        {
           if (this.mCurrentJoystickHighlightedSlot >= 0 &&
               this.mCurrentJoystickHighlightedSlot <= (int)this.TotalCameras)
           {
                this.mCurrentJoystickSelectedSlot = mCurrentJoystickHighlightedSlot;
                this.setSlotSelected(mCurrentJoystickSelectedSlot, this.mSelectColor);
            }
        }

        public void JoystickRightClicked()
        {
            this.deselectSlots();
        }

        /// <summary>
        /// With no selected slot, edge readings move the highlight. Left and right step by 1. Up
        /// and down step by the truncated square root of the slot count, one row in square grids.
        /// The result is clamped to 0 and the last slot. For example, 16 slots with slot 5
        /// highlighted and a low y move to slot 1. With a slot selected, the reading is sent to it
        /// as a PTZ command.
        /// </summary>
        public void JoystickMoved(int xVal, int yVal)
        {
            short maxSlotNum = (short)this.enumTotalCamera;

            // If no slots are selected, select slot 1 and highlight the slot according to joystick movement
            if (this.mCurrentJoystickSelectedSlot == -1)
            {
                // If no slots exist, then return
                if ((int)this.TotalCameras == 0)
                {
                    return;
                }

                // If no slot is highlighted yet, look for first slot to highlight.
                if (this.mCurrentJoystickHighlightedSlot == -1 &&
                    mCurrentJoystickSelectedSlot == -1)
                {
                    this.mCurrentJoystickHighlightedSlot = 0;
                }

                // If the box motion is in the area, we ignore it until the limit of ignores has been passed
                if (xVal <= lowerLimit || yVal <= lowerLimit || xVal >= upperLimit || yVal >= upperLimit)
                {
                    sIgnoreCommandCount++;
                    if (sIgnoreCommandCount < kNumIgnores)
                    {
                        return;
                    }
                }

                // If we are in the limit for moving the joystick to the left, then decrement highlighted value
                if (xVal <= lowerLimit)
                {
                    --this.mCurrentJoystickHighlightedSlot;
                    if (this.mCurrentJoystickHighlightedSlot < 0)
                    {
                        this.mCurrentJoystickHighlightedSlot = 0;
                    }
                }

                else if (yVal <= lowerLimit)
                {
                    this.mCurrentJoystickHighlightedSlot -= (short)Math.Sqrt(maxSlotNum);
                    if (this.mCurrentJoystickHighlightedSlot < 0)
                    {
                        this.mCurrentJoystickHighlightedSlot = 0;
                    }
                }
                else if (xVal >= upperLimit)
                {
                    this.mCurrentJoystickHighlightedSlot++;
                    if (mCurrentJoystickHighlightedSlot > maxSlotNum - 1)
                    {
                        this.mCurrentJoystickHighlightedSlot = (short)(maxSlotNum - 1);
                    }
                }
                else if (yVal >= upperLimit)
                {
                    this.mCurrentJoystickHighlightedSlot += (short)Math.Sqrt(maxSlotNum);
                    if (mCurrentJoystickHighlightedSlot > maxSlotNum - 1)
                    {
                        mCurrentJoystickHighlightedSlot = (short)(maxSlotNum - 1);
                    }
                }

                this.setSlotSelected(this.mCurrentJoystickHighlightedSlot, mHighlightColor);
                sIgnoreCommandCount = 0;
            }
            else
            {
                if (this.IsSlotFilled(this.mCurrentJoystickSelectedSlot))
                {
                    // Only the first matching edge sets a command: low x sends MoveRight, low y
                    // MoveDown, high x MoveLeft and high y MoveUp. doPTZOperation then runs even
                    // for a centred reading, using the command last set.
                    camViewArray[this.mCurrentJoystickSelectedSlot].JoystickMoved(xVal, yVal);

                    if (xVal <= lowerLimit)
                    {
                        camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.MoveRight);
                    }
                    else if (yVal <= lowerLimit)
                    {
                        camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.MoveDown);
                    }
                    else if (xVal >= upperLimit)
                    {
                        camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.MoveLeft);
                    }
                    else if (yVal >= upperLimit)
                    {
                        camViewArray[this.mCurrentJoystickSelectedSlot].setPTZCmd(CommonLib.PtzCmd.MoveUp);
                    }

                    camViewArray[this.mCurrentJoystickSelectedSlot].doPTZOperation();
                }
            }
        }

        /// <summary>
        /// Shows the function name, the exception source, message and stack trace through the
        /// common error display, under this module's name.
        /// </summary>
        internal static void showError(string pstrFunName, Exception ex)
        {
            CommonLib.showError(ModuleName, pstrFunName + ex.Source + "\n" + ex.Message + "\n" + ex.StackTrace);
        }

        /// <summary>
        ///   This function gets called whenever the tridentCamCtrl gets a user interface event that 
        ///   requires the video to switch in (or out of ) playback mode.
        /// </summary>
        /// <param name="command">An enum that indicates which comand the video has requested</param>
        /// <param name="speed">An enum that indicates the speed of the requested playback</param>
        private void remoteControl_PbCmdIssued(PelneMex.CommonLib.PlaybackCmd command,
                                               PelneMex.CommonLib.PlaybackSpeed speed)
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                camViewArray[CurrSlotNo].issuePlaybackCommand(command, speed);
            }
        }

        /// <summary>
        /// Sets and runs the PTZ command on the current slot straight away.
        /// </summary>
        private void remoteControl_PtzCmdIssued(PelneMex.CommonLib.PtzCmd command)
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                camViewArray[CurrSlotNo].setPTZCmd(command);
                camViewArray[CurrSlotNo].doPTZOperation();
            }
        }

        /// <summary>
        ///   This function gets called whenever the UI requires the a diffeent time for playback query
        ///   It enables time to be skipped in playback mode.
        /// </summary>
        private void remoteCtrlVideo_PbCmdTimeChangeIssued(DateTime ipDateTime)
        {
            // Restarts the current slot's playback at the chosen time with a two-minute window.
            // For example, 14:05:00 searches up to 14:07:00. The remote control is not refreshed,
            // so it keeps its playback state.
            camViewArray[CurrSlotNo].setSearchParams(ipDateTime.Year, ipDateTime.Month, ipDateTime.Day, ipDateTime.Hour, ipDateTime.Minute, ipDateTime.Second, ipDateTime.AddMinutes(2));
            showVideo((short)CurrSlotNo, false);
        }

        /// <summary>
        /// Applies the per-second playback event flag to every slot in the layout; errors are
        /// logged.
        /// </summary>
        [Description("Set RaisePlaybackEventForEverySecond property for all slots")]
        public void SetRaisePlaybackEventForAllSlots(bool pbValue)
        {
            try
            {
                for (short i = 0; i < (int)enumTotalCamera; i++)
                {
                    if (i < (int)enumTotalCamera)
                    {
                        SetRaisePlaybackEventForOneSlot(i, pbValue);
                    }
                }
            }
            catch (System.Exception exRaisePlaybackEventForSlot)
            {
                logError("SetRaisePlaybackEventForOneSlot", exRaisePlaybackEventForSlot);
            }
        }

        [Description("Set RaisePlaybackEventForEverySecond property for 1 slot")]
        public void SetRaisePlaybackEventForOneSlot(int psiSlotNo, bool pbValue)
        {
            try
            {
                if (psiSlotNo < (int)this.enumTotalCamera)
                {
                    this.camViewArray[psiSlotNo].setRaiseEventForEverySecond(pbValue);
                }
            }
            catch (System.Exception exSlot)
            {
                logError("SetRaisePlaybackEventForOneSlot", exSlot);
            }
        }

        /// <summary>
        /// Handles the per-second report from the current slot only. It moves the track bar to the
        /// seconds since the search start, when that value is within the bar's range. It also
        /// writes the date in invariant-culture form and the time label.
        /// </summary>
        private void CamControlArray_PlaybackFinishedDisplayingSecond(short siSlotNo, DateTime currentSecondsTimestamp)
        {
            try
            {
                if (siSlotNo == CurrSlotNo)
                {
                    TimeSpan timeSpan = currentSecondsTimestamp.Subtract(mSearchTimesList[CurrSlotNo].PLAYBACK_START_TIME);
                    int currMpegValue = (int)timeSpan.TotalSeconds;

                    //sets current time in track bar                   
                    if (currMpegValue >= EventsColorTrackBar.Minimum && currMpegValue <= EventsColorTrackBar.Maximum)
                    {
                        EventsColorTrackBar.Value = currMpegValue;
                    }

                    //Sets Current time Label in remote control while playback continues.                   
                    remoteCtrlVideo.setDateLabelText(currentSecondsTimestamp.ToString("ddd, MMM d yyyy", DateTimeFormatInfo.InvariantInfo));
                    if (this.CurrCodec.Equals(CommonLib.VideoCodec.ACC))
                    {
                        remoteCtrlVideo.setTimeLabelText(currentSecondsTimestamp.ToLongTimeString());
                    }
                    else
                    {
                        /* =======================================
                         * Due to additional time(1 second) 
                         * we need to calculate the actual time
                         ========================================*/
                        int isNextFrame = 0;
                        // For codecs other than the one named ACC, the shown time is moved one
                        // second in the play direction. For example, a forward report at 12:00:05
                        // displays 12:00:06 and a reverse one 12:00:04.
                        if (camViewArray[CurrSlotNo].PlayBackIsForward == true)
                        {
                            isNextFrame = 1;
                        }
                        else
                        {
                            isNextFrame = -1;
                        }
                        remoteCtrlVideo.setTimeLabelText(currentSecondsTimestamp.AddSeconds(isNextFrame).ToLongTimeString());
                    }
                }
            }           
            catch (Exception ex)
            {
                logError("CamControlArray_PlaybackFinishedDisplayingSecond", ex);
            }
        }

        /// <summary>
        /// Saves or recalls a preset position on the current slot's camera.
        /// </summary>
        void remoteCtrlVideo_SavePresetCmdIssued(int presetPosition)
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                this.camViewArray[CurrSlotNo].setCamPreset(presetPosition);
            }
        }

        void remoteCtrlVideo_GotoPresetCmdIssued(int presetPosition)
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                this.camViewArray[CurrSlotNo].gotoCamPreset(presetPosition);
            }
        }

        void remoteCtrlVideo_PlaybackNextTimePeriodClicked()
        {
        }

        void remoteCtrlVideo_PlaybackPreviousTimePeriodClicked()
        {
        }

        /// <summary>
        /// Both remote-control buttons are passed on to subscribers with the current slot's NVR
        /// address and camera index.
        /// </summary>
        void remoteCtrlVideo_AdvancedSettingsClicked()
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                OnRemoteControlAdvancedSettingsClicked(camViewArray[CurrSlotNo].NVR_IPADDR,
                                                       camViewArray[CurrSlotNo].CAM_INDEX);
            }
        }

        void remoteCtrlVideo_MotionDetectionClicked()
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                OnRemoteControlMotionDetectionClicked(camViewArray[CurrSlotNo].NVR_IPADDR,
                                                       camViewArray[CurrSlotNo].CAM_INDEX);
            }
        }

        /// <summary>
        /// Clears the current slot's playback control; errors are logged.
        /// </summary>
        private void mivibexTrackBar_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                camViewArray[CurrSlotNo].clearPlaybackControl();
            }
            catch (Exception ex)
            {
                logError("mivibexTrackBar_Mousedown()", ex);
            }
        }

        private void mivibexTrackBar_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                Point popUpPoint = new Point(e.X, e.Y);
            }
            catch (Exception ex)
            {
                logError("mivibexTrackBar_MouseMove", ex);
            }
        }

        /// <summary>
        /// Sets the track bar range to the current slot's playback length in whole seconds, for
        /// example 600 for a ten-minute window.
        /// </summary>
        private void setupEventSliderBar()
        {
            try
            {
                //Range is from 0 - endTime in seconds;
                if (CurrSlotNo >= 0 &&
                    CurrSlotNo <= (int)enumTotalCamera)
                {
                    TimeSpan timeSpan = camViewArray[CurrSlotNo].PLAYBK_ENDTIME.Subtract(camViewArray[CurrSlotNo].PLAYBK_STARTTIME);
                    this.EventsColorTrackBar.Minimum = 0;
                    this.EventsColorTrackBar.Maximum = (int)timeSpan.TotalSeconds;
                }
            }
            catch (Exception ex)
            {
                logError("setupEventSliderBar()", ex);
            }
        }

        /// <summary>
        /// Converts the bar value into a time by adding that many seconds to the current slot's
        /// search start. The time is kept for the mouse-up seek.
        /// </summary>
        private void EventsColorTrackBar_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (EventsColorTrackBar.Value >= 0 &&
                    CurrSlotNo >= 0 &&
                    CurrSlotNo <= (int)enumTotalCamera)
                {
                    this.mCurrMouseDownVal = mSearchTimesList[CurrSlotNo].PLAYBACK_START_TIME.AddSeconds((double)EventsColorTrackBar.Value);
                }
            }
            catch (Exception ex)
            {
                logError("EventsColorTrackBar_ValueChanged()", ex);
            }
        }

        /// <summary>
        /// On release, shows the chosen time as a tooltip and seeks the current slot there, keeping
        /// its playback end time.
        /// </summary>
        private void EventsColorTrackBar_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (CurrSlotNo >= 0 &&
                    CurrSlotNo <= (int)enumTotalCamera)
                {
                    // Set the tool tip to the correct value and display it.
                    vcToolTip.SetToolTip(EventsColorTrackBar, this.mCurrMouseDownVal.ToString());

                    // Display the actual video of the new time.

                    camViewArray[CurrSlotNo].setSearchParams(mCurrMouseDownVal.Year, mCurrMouseDownVal.Month, mCurrMouseDownVal.Day,
                                                            mCurrMouseDownVal.Hour, mCurrMouseDownVal.Minute, mCurrMouseDownVal.Second,
                                                            camViewArray[CurrSlotNo].PLAYBK_ENDTIME);
                    camViewArray[CurrSlotNo].showVideoOnPlayback();
                }
            }
            catch (Exception ex)
            {
                logError("EventsColorTrackBar_MouseUp()", ex);
            }
        }

        /// <summary>
        /// Clears the current slot's playback control when a drag starts on the bar.
        /// </summary>
        private void EventsColorTrackBar_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                if (CurrSlotNo >= 0 &&
                    CurrSlotNo <= (int)enumTotalCamera)
                {
                    camViewArray[CurrSlotNo].clearPlaybackControl();
                }
            }
            catch (Exception ex)
            {
                logError("EventsColorTrackBar_MouseDown()", ex);
            }
        }

        /// <summary>
        /// Shows the time under the pointer as a tooltip, using the bar's value at that point added
        /// to the search start in seconds.
        /// </summary>
        private void EventsColorTrackBar_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                Point popMousePoint = new Point(e.X, e.Y);
                int timeIdxVal = EventsColorTrackBar.getValueFromPoint(popMousePoint);
                DateTime dataTime = this.mSearchTimesList[CurrSlotNo].PLAYBACK_START_TIME.AddSeconds(timeIdxVal);
                vcToolTip.SetToolTip(EventsColorTrackBar, dataTime.ToString());
            }
            catch (Exception ex)
            {
                logError("EventsColorTrackBar_MouseMove", ex);
            }
        }

        /// <summary>
        /// Steps the current slot's video by one frame.
        /// </summary>
        void remoteCtrlVideo_SingleStepClicked()
        {
            if (CurrSlotNo >= 0 &&
                CurrSlotNo <= (int)enumTotalCamera)
            {
                camViewArray[CurrSlotNo].showNextFrame();
            }
        }
    }
}
