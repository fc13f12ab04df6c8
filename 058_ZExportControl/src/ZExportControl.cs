/*
 * Hosts up to four export and playback slots inside a WinForms user control and passes most work
 * to an ExportControlArray, which owns the slot controls. Setting TotalCameras or calling
 * createLayout empties the array and rebuilds one, two or four slots; while bCreate is true,
 * sizeAndPositionControl adds each slot. Later resizes run RedrawControl, which calls the same
 * layout methods with bCreate false, so they move and resize the existing slots. enumTotalCamera
 * is the shared slot count, and most per-slot setters and getters compare the slot number against
 * it before touching expCtrlArray. Events raised by the array are adapted and raised again through
 * this control's public events, and errors end in message boxes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Resources;
using static PelneMex.CommonLib;

namespace ZExportControl
{
    public class ZExportControl : System.Windows.Forms.UserControl
    {
        //PB_C5_Changes_Starts_13418972(Added video support for HTTPS)
        private bool[] requestVideoArray = new bool[4];
        /// <summary>
        /// Protocol prefix shared by all slots; getPROTOCOL returns it for any in-range slot. It
        /// can start from the HTTP constant declared further down because constants are resolved at
        /// compile time.
        /// </summary>
        private string strPROTOCOL = HTTP;
        //PB_C5_Changes_Ends_13418972
        private const int SECOND = 1000;
        private const short HALFSEC = 500;
        /// <summary>
        /// Mode switch read by sizeAndPositionControl: true means each call appends a new slot,
        /// false means it moves and resizes an existing one. The create*View methods set it true,
        /// and each layout method sets it back to false at its end, so RedrawControl repositions
        /// slots.
        /// </summary>
        private bool bCreate = false;
        private const short INTERCLEARANCE = 1;
        /// <summary>
        /// Border in pixels used by findSize and oneCamera, exposed through CLEARANCE.
        /// </summary>
        private short siClearance = 3;

        /// <summary>
        /// findSize gives each slot frame this 4:3 width-to-height ratio by multiplying both sides
        /// by one shared integer factor.
        /// </summary>
        private const short XASPECT = 4;
        private const short YASPECT = 3;

        //Total camera types
        public enum NumCams
        {
            /// <summary>
            /// Each member's numeric value is its slot count, so a cast to short gives the
            /// exclusive upper bound used by the slot-range checks; createLayout has no case for a
            /// count of three.
            /// </summary>
            Zero = 0,
            One = 1,
            Two = 2,
            Four = 4
        };

        //Slot positions in View control Array
        private const short FIRSTCAM = 0;
        /// <summary>
        /// Slot indices into expCtrlArray. Slots are appended, so the layout methods must call
        /// sizeAndPositionControl in this index order for each index to match its slot.
        /// </summary>
        private const short SECCAM = 1;
        private const short THIRDCAM = 2;
        private const short FOURTHCAM = 3;
        private const short FIFTHCAM = 4;
        private const short SIXTHCAM = 5;
        private const short SEVENTHCAM = 6;
        private const short EIGHTHCAM = 7;
        private const short NINETHCAM = 8;
        private const short TENTHCAM = 9;
        private const short ELEVENTHCAM = 10;
        private const short TWELVETHCAM = 11;
        private const short THIRTEENTHCAM = 12;
        private const short FOURTEENTHCAM = 13;
        private const short FIFTEENTHCAM = 14;
        private const short SIXTEENTHCAM = 15;

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Owns the slot controls. The constructor creates it with this control as parent, and
        /// DisposeAll sets it to null; after that only showControls checks it for null.
        /// </summary>
        private ExportControlArray expCtrlArray;

        /// <summary>
        /// Parent form state recorded at the last resize that was skipped; SyncPlayback_Resize uses
        /// it to skip the resize that comes when the form is restored as well.
        /// </summary>
        private System.Windows.Forms.FormWindowState currParentWindowState = FormWindowState.Normal;
        
        /// <summary>
        /// Size the layout methods work from. The constructor and RedrawControl copy it from Width
        /// and Height, and createLayout refreshes only the height for zero cameras.
        /// </summary>
        private int DRAW_WIDTH, DRAW_HEIGHT;
        private const String NOCAMERA = "No Camera";

        private bool bApplyAll = false;

        private const int SLOW = -1, NORMAL = 0, FAST = 1, FASTEST = 2;

        private const string STRAPPLY_SELECTED = "Apply Selected";
        private const string STRAPPLY_ALL = "Apply All";

        //EXPORT_PAGE_CHANGES_513963S_STARTS(Added top and middle panels)
        private const int TOPHEIGHT = 40;
        /// <summary>
        /// Only seeds the first entry of findSize's result array, and findSize overwrites that
        /// entry before it returns.
        /// </summary>
        private const int FILLHEIGHT = 80;
        /// <summary>
        /// Backing fields for the panel visibility properties; each setter pushes the new value to
        /// the slots that exist at that moment.
        /// </summary>
        private bool mExportPanelVisible = true;
        private bool mSubExportPanelVisible = true;
        private bool bInstPlayback = true;
        /// <summary>
        /// sizeAndPositionControl passes this to each new slot, and recordingInit copies it to the
        /// slot's FOR_EXPORT_ONLY; createLayout overwrites it with its own argument.
        /// </summary>
        private bool mbIsExportMode = true;
        /// <summary>
        /// Passed to new slots together with the export mode and copied to EXPORT_PANEL_HOVER by
        /// recordingInit, but init does not copy it.
        /// </summary>
        private bool mbIsExportHover = false;
        public enum UITheme
        {
            /// <summary>
            /// THEME maps these to a BackColor and hands the numeric value 0, 1 or 2 to each slot.
            /// </summary>
            None, SteelGray, AquaBlue
        }
        //EXPORT_PAGE_CHANGES_513963S_ENDS

        private const String HTTP = "http://";
        /// <summary>
        /// setPROTOCOL turns on a slot's Encrypted flag only when the protocol matches this prefix
        /// exactly, case included.
        /// </summary>
        private const String HTTPS = "https://";
        /// <summary>
        /// Icon index constants in two groups of six, the black set at 0 to 5 and the white set at
        /// 6 to 11.
        /// </summary>
        private const short PLAYBLACK = 0;
        private const short PAUSEBLACK = 1;
        private const short STOPBLACK = 2;
        private const short REVERSEBLACK = 3;
        private const short FORWARDBLACK = 4;
        private const short ISOBLACK = 5;
        private const short PLAYWHITE = 6;
        private const short PAUSEWHITE = 7;
        private const short STOPWHITE = 8;
        private const short REVERSEWHITE = 9;
        private const short FORWARDWHITE = 10;
        private const short ISOWHITE = 11;

        //MED_ADD_STARTS
        private System.Windows.Forms.ToolTip toolTipPB;
        /// <summary>
        /// Holds 16×16 icons loaded from the embedded resource stream in InitializeComponent.
        /// </summary>
        private System.Windows.Forms.ImageList imgListIcons;
        /// <summary>
        /// Backing field for SUB_CONVERSION_CONTROLS_VISIBLE; unlike the other panel flags, it
        /// starts false.
        /// </summary>
        private bool mConversionCtrlsVisible;
        //MED_ADD_ENDS

        //CON_EVENTS_STARTS
        private camControlFinDispSecHandler finDispSecHandler;
        [System.ComponentModel.Description("Fires when the mouse enters Camera Control")]
        [System.ComponentModel.Category("Custom")]
        public event camControlFinDispSecHandler camControlFinDispSec
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                finDispSecHandler += value;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                finDispSecHandler -= value;
            }
        }

        /// <summary>
        /// Raises camControlFinDispSec for a slot; with no subscribers the delegate is null and
        /// nothing is called.
        /// </summary>
        protected virtual void OncamControlFinDispSec(Int16 nSlotNo,bool value1)
        {
            if (this.finDispSecHandler != null)
            {
                this.finDispSecHandler(nSlotNo, value1);
            }
        }


        //EVENT_IMPLEMENTATION_STARTS
        private camControlDownloadCompleteHandler downloadCompleteHandler;
        [System.ComponentModel.Description("Fires when the Camera Control completes a download ")]
        [System.ComponentModel.Category("Custom")]
        public event camControlDownloadCompleteHandler camControlDownloadComplete
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                downloadCompleteHandler += value;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                downloadCompleteHandler -= value;
            }
        }

        /// <summary>
        /// Runs only when at least one handler is attached; the Int16 slot number widens to the
        /// delegate's Int32 parameter.
        /// </summary>
        protected virtual void OnSlotDownloadComplete(Int16 nSlotNo, String zerverIP,String camIndex)
        {
            if (this.downloadCompleteHandler != null)
            {
                this.downloadCompleteHandler(nSlotNo,zerverIP,camIndex);
            }
        }

        /// <summary>
        /// Backing delegate for playBackDragEnter, raised from the array's OnSlotDragEnter through
        /// ExportControlArray_DragEnter.
        /// </summary>
        private playBackDragEnterHandler dragEnterHandler;
        [System.ComponentModel.Description("Fires when Drag Enters in a playBack Control.")]
        [System.ComponentModel.Category("Custom")]
        public event playBackDragEnterHandler playBackDragEnter
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                dragEnterHandler += value;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                dragEnterHandler -= value;
            }
        }

        /// <summary>
        /// Passes the same DragEventArgs object on, so any change a handler makes to it, such as
        /// Effect, is visible to whoever raised the array event.
        /// </summary>
        protected virtual void OnplayBackDragEnter(Int32 iSlotNo, object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (this.dragEnterHandler != null)
            {
                this.dragEnterHandler(iSlotNo, sender,e);
            }
        }

        /// <summary>
        /// Backing delegate for playBackDragDrop, raised from the array's OnSlotDragDrop in the
        /// same way as drag enter.
        /// </summary>
        private playBackDragDropHandler dragDropHandler;

        [System.ComponentModel.Description("Fires when Drag and Dropped in a playBack Control.")]
        [System.ComponentModel.Category("Custom")]
        public event playBackDragDropHandler playBackDragDrop
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                dragDropHandler += value;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                dragDropHandler -= value;
            }
        }

        protected virtual void OnplayBackDragDrop(Int32 iSlotNo, object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (this.dragDropHandler != null)
            {
                this.dragDropHandler(iSlotNo, sender, e);
            }
        }

        /// <summary>
        /// Backing delegate for camControlMouseDown; its accessors are synchronized like the
        /// others.
        /// </summary>
        private camControlStrPbCtrlMouseDownHandler mouseDownHandler;

        public event camControlStrPbCtrlMouseDownHandler camControlMouseDown
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                mouseDownHandler += value;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                mouseDownHandler -= value;
            }
        }

        /// <summary>
        /// Raises camControlMouseDown with the slot number when handlers are attached.
        /// </summary>
        protected virtual void OncamControlMouseDown(Int32 nSlotNo)
        {
            if (this.mouseDownHandler != null)
            {
                this.mouseDownHandler(nSlotNo);
            }
        }

        /// <summary>
        /// Slot numbers in these signatures are Int32, while ExportControlArray reports them as
        /// Int16 or as text; the forwarding handlers widen or parse them.
        /// </summary>
        public delegate void camControlDownloadCompleteHandler(Int32 iSlotNo, String zerverIP, String camIndex);
        public delegate void playBackDragEnterHandler(Int32 iSlotNo, object sender, System.Windows.Forms.DragEventArgs e);
        public delegate void playBackDragDropHandler(Int32 iSlotNo, object sender, System.Windows.Forms.DragEventArgs e);
        public delegate void camControlStrPbCtrlMouseDownHandler(Int32 iSlotNo);
        public delegate void recControlFileDownloadedHandler(int iSlotNo, String fullFilePathStr);
        public delegate void camControlFinDispSecHandler(Int16 psiSlotNo, bool value1);
        //CON_EVENTS_ENDS

        //EXPORT_PAGE_CHANGES_513963S_STARTS
        [System.ComponentModel.Description("Determines if control is to be used for exporting video")]
        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.DefaultValue(true)]
        public bool FOR_EXPORT
        {
            // A stored flag only. createLayout reads it when TotalCameras is set, and
            // recordingInit copies it to a slot, so it must be set before those calls to reach the
            // slots.
            get { return mbIsExportMode; }
            set { mbIsExportMode = value; }
        }

        [System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.Description("Determines if control is to be used for export")]
        public bool EXPORT_HOVER
        {
            // Read when slots are created and in recordingInit, so set it before those calls for
            // it to reach the slots.
            get { return mbIsExportHover; }
            set { mbIsExportHover = value; }
        }

        [System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Description("Determines if top export panel will be visible")]
        [System.ComponentModel.Category("Custom")]
        public bool EXPORT_PANEL_VISIBLE
        {
            get { return mExportPanelVisible; }
            set
            {
                // Stored, then pushed to each slot below the current camera count; slots added
                // later are not reached by this call.
                mExportPanelVisible = value;
                this.setExportPanelToolBarVisibleForAllSlots(mExportPanelVisible);
            }
        }

        [System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.Description("Determines if sub export panel will be visible")]
        public bool SUB_EXPORT_PANEL_VISIBLE
        {
            get { return mSubExportPanelVisible; }
            set
            {
                // Stored, then pushed to the existing slots the same way as EXPORT_PANEL_VISIBLE.
                mSubExportPanelVisible = value;
                this.setSubExportPanelPlayerCtrlsToolBarVisibleForAllSlots(mSubExportPanelVisible);
            }
        }

        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Description("Determines if sub export panel will be visible")]
        public bool SUB_CONVERSION_CONTROLS_VISIBLE
        {
            get { return mConversionCtrlsVisible; }
            set
            {
                // Stored, then written into each existing slot's CONVERSION_CTRLS_VISIBLE.
                mConversionCtrlsVisible = value;
                this.setConversionControlsVisibleAllSlots(mConversionCtrlsVisible);
            }
        }
        //EXPORT_PAGE_CHANGES_513963S_ENDS

        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.DefaultValue(typeof(NumCams), "None")]
        [System.ComponentModel.Description("Total Number of Cameras in the Control")]
        public NumCams TotalCameras
        {
            get { return enumTotalCamera; }
            set 
            { 
                // Stored here, then createLayout rebuilds the slots; a value other than 0, 1, 2 or
                // 4 stays stored, but createLayout leaves the slots untouched.
                enumTotalCamera = value;
                createLayout((Int16)value,mbIsExportMode);
            }
        }

        [System.ComponentModel.DefaultValue(3)]
        [System.ComponentModel.Category("Custom")]
        [System.ComponentModel.Description("Clearance Value while drawing the Control")]
        public Int16 CLEARANCE
        {
            // Changing it does not trigger a new layout; it takes effect at the next findSize
            // call, on creation or in RedrawControl.
            get { return siClearance; }
            set { siClearance = value; }
        }

        public bool APPLY_ALL
        {
            get { return bApplyAll; }
            set { bApplyAll = value; }
        }

        private NumCams enumTotalCamera = NumCams.Zero;
        
        public UITheme THEME
        {
            get
            {
                return enumTheme;
            }
            set
            {

                // A value outside the three members leaves BackColor unchanged, but it is still
                // passed to the slots and stored.
                switch (value)
                {
                    case UITheme.None:
                        this.BackColor = Color.FromKnownColor(KnownColor.Control);
                        break;
                    case UITheme.SteelGray:
                        this.BackColor = Color.Gray;
                        break;
                    case UITheme.AquaBlue:
                        this.BackColor = Color.FromArgb(192, 192, 255);
                        break;
                }

                // Runs before enumTheme is stored, so if a slot throws, BackColor has already
                // changed while THEME still returns the old value. Only slots that exist now
                // receive the theme.
                this.setThemeinPlayer((Int16)value);
                enumTheme = value;
            }
        }

        /// <summary>
        /// Starts as SteelGray, matching the Gray BackColor set in InitializeComponent.
        /// </summary>
        private UITheme enumTheme = UITheme.SteelGray;

        public ZExportControl()
        {
            // InitializeComponent runs first so the cached draw size is the designer size of
            // 568×360 before any layout uses it.
            InitializeComponent();
            expCtrlArray = new ExportControlArray(this);
            DRAW_WIDTH = this.Width;
            DRAW_HEIGHT = this.Height;

            // Array events go to private handlers here; the drag and download handlers adapt their
            // arguments and raise this control's public events.
            expCtrlArray.OnFinDisplayingSec += new ExportControlArray.FinDisplayingSecHandler(ExportControlArray_FinDisplayingSec);
            expCtrlArray.OnSlotDragEnter += new ExportControlArray.SlotDragHandler(ExportControlArray_DragEnter);
            expCtrlArray.OnSlotDragDrop += new ExportControlArray.SlotDragHandler(ExportControlArray_DragDrop);
            expCtrlArray.OnSlotDownloadComplete += new ExportControlArray.SlotDownloadCompleteHandler(ExportControlArray_DownloadComplete);
        }

        /// <summary>
        /// Returns early while any slot whose requestVideoArray flag is true still has FIN_DISP_SEC
        /// false. Once every requested slot is done, it clears the flag on every slot so the next
        /// round starts from false. Example with slots 0 and 1 both requested: slot 0 true and slot
        /// 1 false returns; when slot 1 also turns true, both are cleared. requestVideoArray has
        /// four entries, so the array count must not exceed four.
        /// </summary>
        private void ExportControlArray_FinDisplayingSec(string sender, bool value1)
        {
            // The check runs under the same monitor as the synchronized event accessors; the
            // clearing loop below runs after the lock is released.
            lock(this)
            {
                for(int i =0 ; i < expCtrlArray.Count; i++)
                {
                    if(requestVideoArray[i].Equals(true))
                    {
                        if(expCtrlArray[i].FIN_DISP_SEC.Equals(false))
                            return;
                    }
                }
            }
            for(int j =0; j < expCtrlArray.Count; j++)
            {
               expCtrlArray[j].FIN_DISP_SEC = false;
           }
        }

        private void ExportControlArray_DragEnter(Int16 pnSlotNo, object sender, System.Windows.Forms.DragEventArgs e)
        {
            OnplayBackDragEnter(pnSlotNo, sender, e);
        }

        private void ExportControlArray_DragDrop(Int16 pnSlotNo, object sender, System.Windows.Forms.DragEventArgs e)
        {
            OnplayBackDragDrop(pnSlotNo, sender, e);
        }

        private void ExportControlArray_DownloadComplete(String pnSlotNo, String zerverIP,String camIndex)
        {
            // The array reports the slot as text. Int16.Parse throws FormatException for
            // non-numeric text and OverflowException outside the Int16 range, and nothing here
            // catches either.
            OnSlotDownloadComplete(Int16.Parse(pnSlotNo), zerverIP, camIndex);
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the slot controls are released through
            // DisposeAll.
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ZExportControl));
            this.toolTipPB = new System.Windows.Forms.ToolTip(this.components);
            this.imgListIcons = new System.Windows.Forms.ImageList(this.components);
            // 
            // imgListIcons
            // 
            this.imgListIcons.ImageSize = new System.Drawing.Size(16, 16);
            this.imgListIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListIcons.ImageStream")));
            this.imgListIcons.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // ZExportControl
            // 
            this.BackColor = System.Drawing.Color.Gray;
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Name = "ZExportControl";
            this.Size = new System.Drawing.Size(568, 360);
            this.Resize += new System.EventHandler(this.SyncPlayback_Resize);

        }
        #endregion

        /// <summary>
        /// Rebuilds the slots for 0, 1, 2 or 4 cameras; any other count falls through the switch
        /// and changes only mbIsExportMode. Zero empties the array and refreshes DRAW_HEIGHT. An
        /// exception during building is shown in a message box with its source and is not passed
        /// on.
        /// </summary>
        public void createLayout(Int16 piTotalCameras,bool pbExportMode)
        {
            try
            {
                mbIsExportMode = pbExportMode;
                switch (piTotalCameras)
                {
                    case 0:
                        DRAW_HEIGHT = this.Height;
                        enumTotalCamera = NumCams.Zero;
                        expCtrlArray.RemoveAll();
                        break;
                    case 1:
                        createOnecamView();
                        break;
                    case 2:
                        createTwocamView();
                        break;
                    case 4:
                        createFourcamView();
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + " in " + ex.Source);
            }
            
        }
        /// <summary>
        /// Sets the count to zero before RemoveAll so enumTotalCamera does not claim slots the
        /// array no longer holds. It then sets the new count and bCreate so oneCamera appends, and
        /// showControls makes the new slot visible.
        /// </summary>
        private void createOnecamView()
        {
            enumTotalCamera = NumCams.Zero;
            expCtrlArray.RemoveAll();

            enumTotalCamera = NumCams.One;
            bCreate = true;
            oneCamera();
            showControls(true);
        }
        /// <summary>
        /// Same sequence as createOnecamView, building two stacked slots.
        /// </summary>
        private void createTwocamView()
        {
            enumTotalCamera = NumCams.Zero;
            expCtrlArray.RemoveAll();

            enumTotalCamera = NumCams.Two;
            bCreate = true;
            //EXPORT_PAGE_CHANGES_513963S_STARTS
            twoCamera_export();
            //EXPORT_PAGE_CHANGES_513963S_ENDS

            showControls(true);
        }

        /// <summary>
        /// Same sequence as createOnecamView, building four stacked slots.
        /// </summary>
        private void createFourcamView()
        {
            enumTotalCamera = NumCams.Zero;
            expCtrlArray.RemoveAll();

            enumTotalCamera = NumCams.Four;
            bCreate = true;
            //EXPORT_PAGE_CHANGES_513963S_STARTS
            fourCamera_export();
            //EXPORT_PAGE_CHANGES_513963S_ENDS
            showControls(true);
        }

        /// <summary>
        /// Centres one 4:3 slot in the draw area. At 568×360 with clearance 3, findSize gives
        /// 472×354, so the slot goes to left (568−472)/2+3 = 51 and top (360−354)/2+3 = 6.
        /// </summary>
        private void oneCamera()
        {
            int[] arrSize = findSize(DRAW_WIDTH, DRAW_HEIGHT);

            sizeAndPositionControl(
                FIRSTCAM,
                arrSize[0],
                arrSize[1],
                (DRAW_WIDTH - arrSize[0]) / 2 + this.CLEARANCE,
                (DRAW_HEIGHT - arrSize[1]) / 2 + this.CLEARANCE);

            bCreate = false;
        }

        /// <summary>
        /// Stacks two full-width slots, each half the draw height minus one pixel, with no
        /// clearance. At 568×360 both are 568×179, at (0,0) and (0,179). The second slot's position
        /// is read back from the first, so the first must be placed before it.
        /// </summary>
        private void twoCamera_export()
        {
            int[] arrSize = findSize(DRAW_WIDTH , DRAW_HEIGHT / 2);

            sizeAndPositionControl(FIRSTCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 2 - 1,
                    0,
                    0);

            sizeAndPositionControl(SECCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 2 - 1,
                    expCtrlArray[FIRSTCAM].Left,
                    expCtrlArray[FIRSTCAM].Top + expCtrlArray[FIRSTCAM].Height);
            bCreate = false;
        }

        /// <summary>
        /// Stacks four full-width slots, each a quarter of the height minus one pixel. At 568×360
        /// each is 568×89, with tops at 0, 89, 178 and 267. Each top comes from the slot above, so
        /// these calls must stay in this order.
        /// </summary>
        private void fourCamera_export()
        {
            int[] arrSize = findSize(DRAW_WIDTH/2, DRAW_HEIGHT/2);

            sizeAndPositionControl(FIRSTCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 4 - 1,
                    0,
                    0);

            sizeAndPositionControl(SECCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 4 - 1,
                    expCtrlArray[FIRSTCAM].Left, 
                    expCtrlArray[FIRSTCAM].Top + expCtrlArray[FIRSTCAM].Height);

            sizeAndPositionControl(THIRDCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 4 - 1,
                    expCtrlArray[SECCAM].Left, 
                    expCtrlArray[SECCAM].Top + expCtrlArray[SECCAM].Height);

            sizeAndPositionControl(FOURTHCAM,
                    DRAW_WIDTH,
                    DRAW_HEIGHT / 4 - 1,
                    expCtrlArray[THIRDCAM].Left, 
                    expCtrlArray[THIRDCAM].Top + expCtrlArray[THIRDCAM].Height);
            bCreate = false;
        }


        ////Export Methods --- STARTS////

        [System.ComponentModel.Description("Set export direcotry for given slot no")]
        public void setExportDir(Int16 psiSlotNo, String exportDir)
        {
          
            // An out-of-range slot gets a warning dialog rather than an exception; with Two
            // cameras, slot 2 shows Total Cameras less than 3. There is no try here, so exceptions
            // thrown by the slot reach the caller.
            if (psiSlotNo < (short)enumTotalCamera)
            {
                expCtrlArray[psiSlotNo].setExportRecDir(exportDir);
            }
            else
            {
                showError("Total Cameras less than " + (psiSlotNo + 1));
            }
            }

        [System.ComponentModel.Description("Set export directory for all slots")]
        public void setExportDirForAllSlots(String exportDir)
        {
            try
            {

                // Uses the array's own Count rather than enumTotalCamera; because the try wraps
                // the whole loop, the first slot that fails stops the rest.
                for (int i = 0; i < expCtrlArray.Count; i++)
                {
                    expCtrlArray[i].setExportRecDir(exportDir);
                }
            }
            catch (System.Exception e) { logError("setExportDirForAllSlots", e); }
            }

        [System.ComponentModel.Description("Set recording init for given slot no")]
        public void recordingInit(Int16 psiSlotNo, String vzIPAddr, String camIndex, String vzName, String vzMacAddr, String camName, String camMacAddr, String camCompanyName,
         String folderDir, String usrName, String passwd,VideoCodec recordingCodecType,bool isEncrypted)
        {

            // Encrypted is set before the slot's recordingInit, so the flag is in place when that
            // call runs; the export mode and hover flags are copied afterwards.
            if (psiSlotNo < (short)enumTotalCamera)
            {
                expCtrlArray[psiSlotNo].Encrypted = isEncrypted;
                expCtrlArray[psiSlotNo].recordingInit(vzIPAddr, camIndex, vzName, vzMacAddr, camName, camMacAddr, camCompanyName, folderDir, usrName, passwd, recordingCodecType);
                expCtrlArray[psiSlotNo].FOR_EXPORT_ONLY = mbIsExportMode;
                expCtrlArray[psiSlotNo].EXPORT_PANEL_HOVER = mbIsExportHover;
            }
            else
            {
                showError("Total Cameras less than " + (psiSlotNo + 1));
            }
        }

        [System.ComponentModel.Description("Set export dates for given slot no")]
        public void setLocalRecordingDates(Int16 psiSlotNo, DateTime searchStartDate, DateTime searchEndDate,
            int startHour, int startMinute, int startSec, int endHour, int endMinute, int endSec)
        {
            // Passes the date range and the start and end times straight to the slot; an
            // out-of-range slot gets the warning dialog.
            if (psiSlotNo < (short)enumTotalCamera)
            {
                expCtrlArray[psiSlotNo].setLocalRecordingDates(searchStartDate, searchEndDate,
                    startHour, startMinute, startSec,
                    endHour, endMinute, endSec);
            }
            else
            {
                showError("Total Cameras less than " + (psiSlotNo + 1));
            }
            }

        [System.ComponentModel.Description("Set export dates for all slots")]
        public void setLocalRecordingDatesForAllSlots(DateTime searchStartDate, DateTime searchEndDate,
            int startHour, int startMinute, int startSec, int endHour, int endMinute, int endSec)
        {
            // Covers every slot the array holds with no try, so an exception from one slot leaves
            // the later slots unchanged and reaches the caller.
            for (int i = 0; i < expCtrlArray.Count; i++)
            {
                expCtrlArray[i].setLocalRecordingDates(searchStartDate, searchEndDate,
                    startHour, startMinute, startSec,
                    endHour, endMinute, endSec);
            }
        }


        [System.ComponentModel.Description("Start export for given slot")]
        public void startLocalThread(int psiSlotNo)
        {
            // No range check and no try; the index goes straight to the array indexer.
            expCtrlArray[psiSlotNo].startLocalRecThread();
        }

        [System.ComponentModel.Description("Start export for all slots")]
        public void startLocalThreadForAllSlots()
        {
            // Starts each slot's local thread in array order.
            for (int i = 0; i < expCtrlArray.Count; i++)
            {
                expCtrlArray[i].startLocalRecThread();
            }
        }

        [System.ComponentModel.Description("Stop export for given slot")]
        public void stopLocalThread(int psiSlotNo)
        {
            // Like startLocalThread, no range check and no try.
            expCtrlArray[psiSlotNo].stopLocalThread();
        }

        [System.ComponentModel.Description("Stop export for all slots")]
        public void stopLocalThreadForAllSlots()
        {
            // Stops each slot's local thread in array order.
            for (int i = 0; i < expCtrlArray.Count; i++)
            {
                expCtrlArray[i].stopLocalThread();
            }
        }

        ////Export Methods --- ENDS////


        private void twoCamera()
        {
            // Places two 4:3 slots side by side, each sized for half the width. At 568×360,
            // findSize(284, 360) gives 276×207, so the first slot goes to left (568−552)/2+3 = 11
            // and top (360−207)/2+3 = 79, and the second to left 11+276+1 = 288 at the same top.
            int[] arrSize = findSize(DRAW_WIDTH/2, DRAW_HEIGHT);

            sizeAndPositionControl(FIRSTCAM,
                    arrSize[0], 
                    arrSize[1], 
                    (DRAW_WIDTH - arrSize[0]*2)/2 + this.CLEARANCE,
                    (DRAW_HEIGHT - arrSize[1]) / 2 + this.CLEARANCE);

            sizeAndPositionControl(SECCAM,
                    arrSize[0], 
                    arrSize[1], 
                    expCtrlArray[FIRSTCAM].Left + arrSize[0] + INTERCLEARANCE,
                    expCtrlArray[FIRSTCAM].Top);
            bCreate = false;
        }

        private void fourCamera()
        {
            // Lays out a 2×2 grid of 4:3 slots separated by INTERCLEARANCE. At 568×360,
            // findSize(284, 180) gives 232×174, which puts the slots at (55,9), (288,9), (55,184)
            // and (288,184).
            int[] arrSize = findSize(DRAW_WIDTH/2, DRAW_HEIGHT/2);

            sizeAndPositionControl(FIRSTCAM, 
                    arrSize[0], 
                    arrSize[1],
                    (DRAW_WIDTH - arrSize[0]*2)/2  + this.CLEARANCE,
                    (DRAW_HEIGHT - arrSize[1]*2)/2  + this.CLEARANCE);

            sizeAndPositionControl(SECCAM, 
                    arrSize[0], 
                    arrSize[1],
                    expCtrlArray[FIRSTCAM].Left + arrSize[0] + INTERCLEARANCE,
                    expCtrlArray[FIRSTCAM].Top);

            sizeAndPositionControl(THIRDCAM, 
                    arrSize[0], 
                    arrSize[1],
                    expCtrlArray[FIRSTCAM].Left,
                    expCtrlArray[FIRSTCAM].Top + arrSize[1] + INTERCLEARANCE);

            sizeAndPositionControl(FOURTHCAM, 
                    arrSize[0], 
                    arrSize[1],
                    expCtrlArray[FIRSTCAM].Left + arrSize[0] + INTERCLEARANCE,
                    expCtrlArray[THIRDCAM].Top);
            bCreate = false;
        }

        public void setPROTOCOL(String psPROTOCOL)
        {
            // Stores the shared protocol, then sets Encrypted on each existing slot through the
            // per-slot overload; slots added later are not reached by this call.
            this.strPROTOCOL = psPROTOCOL;
            for (Int16 nSlotNo = 0; nSlotNo < (short)enumTotalCamera; nSlotNo++)
            {
                setPROTOCOL(nSlotNo, psPROTOCOL);
            }
        }

        public String getPROTOCOL(Int16 pnSlotNo)
        {
            // Every in-range slot gets the same shared string; an out-of-range slot gets null.
            if (pnSlotNo < (short)enumTotalCamera)
            {
                return this.strPROTOCOL;
            }
            return null;

        }

        public void setPROTOCOL(Int16 pnSlotNo, String psPROTOCOL)
        {
            if (pnSlotNo < (short)enumTotalCamera)
            {
                if (psPROTOCOL.Equals(HTTPS))
                {
                    expCtrlArray[pnSlotNo].Encrypted = true;
                }
                else
                {
                    expCtrlArray[pnSlotNo].Encrypted = false;

                }
            }
        }

        private void sizeAndPositionControl(Int16 pnSlotNo, int piWidth, int piHeight, int piLeft, int piTop)
        {
            // When adding, pnSlotNo is not used: AddNewCamControl appends, so the slot index
            // follows call order. When repositioning, the slot at pnSlotNo must already exist.
            if (bCreate == true)
            {
                //MED_ADD_STARTS
                expCtrlArray.AddNewCamControl(
                    piWidth,
                    piHeight,
                    piLeft,
                    piTop,mbIsExportMode,mbIsExportHover);
                //MED_ADD_ENDS
            }
            else
            {
                expCtrlArray[pnSlotNo].Width = piWidth;
                expCtrlArray[pnSlotNo].Height = piHeight;
                expCtrlArray[pnSlotNo].Left = piLeft;
                expCtrlArray[pnSlotNo].Top = piTop;
            }
        }

        /// <summary>
        /// Finds the largest 4:3 frame that fits in the given area after removing CLEARANCE from
        /// each side, together with the leftover margins. Entries 0 and 1 are width and height, and
        /// entries 2 and 3 are half of the unused horizontal and vertical space. All four entries
        /// are overwritten, so their starting values never reach the caller.
        /// </summary>
        private int[] findSize(int piWidth, int piHeight)
        {
            //RETURN ARRAY: Array element zero and one contain grid panel width and height, two and three are xspace and yspace resp

            //EXPORT_PAGE_CHANGES_513963S_STARTS
            int[] result = { FILLHEIGHT, 60, CLEARANCE, CLEARANCE };
            //EXPORT_PAGE_CHANGES_513963S_ENDS
            int w = piWidth;
            int h = piHeight;
            int dw = 0;
            int dh = 0;
            int factor = 0;
            int xSpace = w - (2 * CLEARANCE); // add a left and right border to add space here
            int ySpace = h - (2 * CLEARANCE); // add a top and bottom border to add space here

            int midYSpace = ySpace;

            // Wide area: the height sets the factor, and if four units are wider than the space,
            // the height is cut by 10 pixels at a time. Example: 306×300 gives spaces of 300 and
            // 294; factor 98 needs a width of 392, and the loop steps down to 224, where factor 74
            // gives 296, which fits 300, so the frame is 296×222.
            if (xSpace >= ySpace)
            {                
                factor = ySpace / YASPECT;
                while (factor * XASPECT > xSpace)
                {
                    midYSpace -= 10;
                    factor = midYSpace / YASPECT;
                }
            }
            else
            {
                // Tall area: the width sets the factor alone. Spaces of 200 by 300 give factor 50
                // and a 200×150 frame, which always fits the taller space.
                factor = xSpace / XASPECT;
            }
            dw = factor * XASPECT;
            dh = factor * YASPECT;
            result[0] = dw;
            result[1] = dh;
            // Integer division floors odd margins; at the designer size, the 562×354 space and
            // 472×354 frame give margins of 45 and 0.
            result[2] = (xSpace - dw) / 2;
            result[3] = (ySpace - dh) / 2;

            return result;
        }

        public void RemoveAll(bool bVisible)
        {
            try
            {
                // showControls runs before the count is zeroed, because it only loops up to
                // enumTotalCamera; in the opposite order no slot would change visibility. Errors
                // go to logError.
                this.showControls(bVisible);
                enumTotalCamera = NumCams.Zero;
                expCtrlArray.RemoveAll();
            }
            catch (System.Exception e)
            {
                logError("ViewControl-RemoveAll", e);
            
            }
        }
         
        public void DisposeAll(bool bVisible)
        {
            // Same order as RemoveAll but with no try, and the array is dropped afterwards. Most
            // other members dereference expCtrlArray directly, so the control must not be laid out
            // again after this; RedrawControl does nothing because the count is zero.
            this.showControls(bVisible);

            enumTotalCamera = NumCams.Zero;
            expCtrlArray.DisposeAll();
            expCtrlArray = null;
        }

        private void showControls(bool bVisible)
        {
            // Does nothing when the array is gone or empty; otherwise it changes the slots below
            // enumTotalCamera, which must not exceed the array's count.
            if (expCtrlArray != null && expCtrlArray.Count > 0)
            {
                for (Int16 i = 0; i < (short)enumTotalCamera; i++)
                {
                    expCtrlArray[i].Visible = bVisible;
                }
            }
        }

        public static void logError(string pstrFunction, Exception ex)
        {
            System.IO.StreamWriter sValLogFile = null;
            try
            {
                // Joins the function name, message, source and stack trace into one string and
                // shows it in a message box.
                String strError = pstrFunction + ": " + ex.Message + ";" + ex.Source + ";" + ex.StackTrace;
                MessageBox.Show(strError);
            }
            catch
            {
                if (sValLogFile != null)
                    sValLogFile.Close();
            }
        }


        //CON_EVENTS_STARTS
        public static void showError(string pstrError)
        {
            // Shows a modal warning dialog with only an OK button; the call blocks until the user
            // dismisses it.
            MessageBox.Show(pstrError, "Mivibex SyncPlayback", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        //CON_EVENTS_ENDS

        private void SyncPlayback_Resize(object sender, System.EventArgs e)
        {
            // A control with no parent form counts as Normal and always redraws. The layout is
            // skipped while the form is minimized and on the first resize after that. Trace:
            // minimizing stores Minimized and returns; restoring sees the stored Minimized, stores
            // Normal and returns; only the next resize runs RedrawControl.
            System.Windows.Forms.FormWindowState parentWindowState = this.ParentForm == null ? 
                System.Windows.Forms.FormWindowState.Normal : this.ParentForm.WindowState;

            if (this.ParentForm != null)
            {
                if (parentWindowState.Equals(System.Windows.Forms.FormWindowState.Minimized)
                        || currParentWindowState.Equals(System.Windows.Forms.FormWindowState.Minimized))
                {
                    currParentWindowState = this.ParentForm.WindowState;
                    return;
                }
            }
              RedrawControl();
        }

        public void RedrawControl()
        {
            // Picks up the current size, then repositions the existing slots with the same layout
            // method used when they were created; bCreate is false here, so no slots are added.
            // Zero cameras, or any count not listed, does nothing.
            DRAW_WIDTH = this.Width;
            DRAW_HEIGHT = this.Height;

            switch (enumTotalCamera)
            {
                case NumCams.One:
                    oneCamera();
                    break;
                case NumCams.Two:
                    //EXPORT_PAGE_CHANGES_513963S_STARTS
                    twoCamera_export();
                    //EXPORT_PAGE_CHANGES_513963S_ENDS
                    break;
                case NumCams.Four:
                    //EXPORT_PAGE_CHANGES_513963S_STARTS
                    fourCamera_export();
                    //EXPORT_PAGE_CHANGES_513963S_ENDS
                    break;
            }
        }

        [System.ComponentModel.Description("Get Zerver IP for the slot no")]
        public String getZerverIP(Int16 psiSlotNo)
        {
            try
            {
                // Returns an empty string both for an out-of-range slot and when the slot throws,
                // so callers cannot tell these apart from a slot whose address is empty.
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return expCtrlArray[psiSlotNo].ZerverIP;
                }
            }
            catch
            {
                return "";
            }
            return "";
        }

        [System.ComponentModel.Description("Set Zerver IP for the slot no")]
        public void setZerverIP(Int16 psiSlotNo, String pstrZerverIP)
        {
            try
            {
                // Failures are reported through logError and not rethrown.
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    expCtrlArray[psiSlotNo].ZerverIP = pstrZerverIP;
                }
            }
            catch (System.Exception e)
            {
                logError("setZerverIp", e);
            }
        }

        [System.ComponentModel.Description("Set Zerver IP for all the slots")]
        public void setZerverIP(String pstrZerverIP)
        {
            // Each slot goes through the guarded per-slot setter, so a failure in one slot is
            // logged and the loop continues.
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setZerverIP(i, pstrZerverIP);
            }
        }
        //CON_EVENTS_STARTS
        public void init(int psiSlotNo, String pstrZerverIP, String piCamIndex, String psVZName, String psVZMacAddr, String pstrCameraName, String psCamMacAddr,
           String pstrCameraBrand, String psFolderDir, String pstrUserName, String pstrPassword, PelneMex.CommonLib.VideoCodec recordingCodecType, bool isEncrypted)
        {
            //PB_C5_Changes_Starts_13422410
            if (psiSlotNo < (short)enumTotalCamera)
            {
                // Same steps as recordingInit, except that FOR_EXPORT_ONLY is forced to true
                // whatever mbIsExportMode holds, and EXPORT_PANEL_HOVER is not touched.
                expCtrlArray[psiSlotNo].Encrypted = isEncrypted;
                expCtrlArray[psiSlotNo].recordingInit(pstrZerverIP, piCamIndex, psVZName, psVZMacAddr, pstrCameraName, psCamMacAddr, pstrCameraBrand, psFolderDir, pstrUserName, pstrPassword, recordingCodecType);
                expCtrlArray[psiSlotNo].FOR_EXPORT_ONLY = true;
            }
            else
            {
                showError("Total Cameras less than " + (psiSlotNo + 1));
            }
            //PB_C5_Changes_Ends_13422410
            }

        [System.ComponentModel.Description("Get camera name for the slot no")]
        public String getCameraName(Int16 psiSlotNo)
        {
            try
            {
                // Empty string for an out-of-range or failing slot, as in getZerverIP.
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return expCtrlArray[psiSlotNo].CameraName;
                }
            }
            catch
            {
                return "";
            }
            return "";
        }

        [System.ComponentModel.Description("Set Camera Name for the slot no")]
        public void setCameraName(Int16 psiSlotNo, String pstrCameraName)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    expCtrlArray[psiSlotNo].CameraName = pstrCameraName;
                }
            }
            catch (System.Exception e)
            {
                logError("setCamName", e);
            }
        }

        [System.ComponentModel.Description("Set Camera Name for all the slots")]
        public void setRecordingCodecForAllSlots(VideoCodec recordingCodecType)
        {
            // Applies the codec slot by slot through setRecordingCodec, which logs a failing slot
            // and goes on to the next.
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setRecordingCodec(i, recordingCodecType);
            }
        }

        [System.ComponentModel.Description("Set Camera Name for the slot no")]
        public void setRecordingCodec(Int16 psiSlotNo, VideoCodec recordingCodecType)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    // Hands the codec to the slot's own setter; an exception is logged and not
                    // rethrown.
                    expCtrlArray[psiSlotNo].setRecordingCodecType(recordingCodecType);
                
                }
            }
            catch (System.Exception e)
            {
                logError("setRecordingCodec", e);
            }
        }

        //CON_EVENTS_ENDS

        [System.ComponentModel.Description("Set Camera Name for all the slots")]
        public void setRecordingCodec(String pstrCameraName)
        {
            // Sets each slot's camera name to the given string through setCameraName.
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setCameraName(i, pstrCameraName);
            }
        }

        public Int32 getCamIndex(Int16 psiSlotNo)
        {
            try
            {
                // Returns -1 both for an out-of-range slot and for a slot that threw.
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    return expCtrlArray[psiSlotNo].CamIndex;
                }
            }
            catch
            {
                return -1;
            }
            return -1;
        }


        //EXPORT_PAGE_CHANGES_513963NT_STARTS
        private void setExportPanelToolBarVisibleForAllSlots(bool isVisible)
        {
            // Loops over the existing slots; each one is guarded and logged on its own.
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setExportPanelToolBarVisible(i, isVisible);
            }
        }
        //EXPORT_PAGE_CHANGES_513963NT_ENDS

        //MED_CHANGES_STARTS
        private void setConversionControlsVisibleAllSlots(bool isVisible)
        {
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setConversionControlsVisible(i, isVisible);
            }
        }

        private void setConversionControlsVisible(Int16 psiSlotNo, bool isVisible)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    // Writes the slot's CONVERSION_CTRLS_VISIBLE property directly, while the
                    // other two visibility helpers call slot methods.
                    expCtrlArray[psiSlotNo].CONVERSION_CTRLS_VISIBLE = isVisible;
                }
            }
            catch (System.Exception e)
            {
                logError("setExportPanelToolBarVisible", e);
            }
        }


        private void setExportPanelToolBarVisible(Int16 psiSlotNo, bool isVisible)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    // Hands the flag to the slot's own method; an exception is logged and the
                    // caller's loop goes on.
                    expCtrlArray[psiSlotNo].setExportPanelToolBarVisible(isVisible);
                }
            }
            catch (System.Exception e)
            {
                logError("setExportPanelToolBarVisible", e);
            }
        }

        private void setSubExportPanelPlayerCtrlsToolBarVisibleForAllSlots(bool isVisible)
        {
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setSubExportPanelPlayerCtrlsToolBarVisible(i, isVisible);
            }
        }

        private void setSubExportPanelPlayerCtrlsToolBarVisible(Int16 psiSlotNo, bool isVisible)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    // Same pattern as setExportPanelToolBarVisible, for the player controls in the
                    // sub panel.
                    expCtrlArray[psiSlotNo].setSubExportPanelPlayerCtrlsToolBarVisible(isVisible);
                }
            }
            catch (System.Exception e)
            {
                logError("setSubExportPanelPlayerCtrlsToolBarVisible", e);
            }
        }
        //MED_CHANGES_ENDS

        [System.ComponentModel.Description("Set Camera Index for the slot no")]
        public void setCamIndex(Int16 psiSlotNo, int piCamIndex)
        {
            try
            {
                if (psiSlotNo < (short)enumTotalCamera)
                {
                    // Writes the index straight into the slot's CamIndex; an exception is logged.
                    expCtrlArray[psiSlotNo].CamIndex = piCamIndex;
                }
            }
            catch (System.Exception e)
            {
                logError("setCamIndex", e);
            }
        }

        [System.ComponentModel.Description("Set Camera Index for all the slots")]
        public void setCamIndex(int piCamIndex)
        {
            // Gives every existing slot the same camera index.
            for (Int16 i = 0; i < (short)enumTotalCamera; i++)
            {
                this.setCamIndex(i, piCamIndex);
            }
        }

        [System.ComponentModel.Description("Set User Name for the slot no")]
        public void setUserName(Int16 psiSlotNo, String pstrUserName)
        {
            try
            {
                // Unlike most setters, a failure here shows the exception message through
                // showError instead of logError's stack trace.
                if (psiSlotNo < (Int16)enumTotalCamera)
                {
                    expCtrlArray[psiSlotNo].UserName = pstrUserName;
                }
            }
            catch (System.Exception e)
            {
                showError("setUserName -" + e.Message);
            }
        }

        [System.ComponentModel.Description("Set User Name for all the slots")]
        public void setUserName(String pstrUserName)
        {
            for (Int16 i = 0; i < (Int16)enumTotalCamera; i++)
            {
                this.setUserName(i, pstrUserName);
            }
        }

        [System.ComponentModel.Description("Set Password for the slot no")]
        public void setPassword(Int16 psiSlotNo, String pstrPassword)
        {
            try
            {
                // Reports failures the same way as setUserName.
                if (psiSlotNo < (Int16)enumTotalCamera)
                {
                    expCtrlArray[psiSlotNo].Password = pstrPassword;
                }
            }
            catch (System.Exception e)
            {
                showError("setPassword -" + e.Message);
            }
        }

        [System.ComponentModel.Description("Set Password for all the slots")]
        public void setPassword(String pstrPassword)
        {
            for (Int16 i = 0; i < (Int16)enumTotalCamera; i++)
            {
                this.setPassword(i, pstrPassword);
            }
        }

        public void startExport(int iSlotNo)
        {
            try
            {
                // No slot-range check; any exception is reported through logError and not
                // rethrown.
                expCtrlArray[iSlotNo].startExport();
            }
            catch (System.Exception e)
            {
                logError("startExport", e);
            }
        }

        public void stopExport(int iSlotNo)
        {
            try
            {
                // Like startExport: no range check, and exceptions are logged.
                expCtrlArray[iSlotNo].stopExport();
            }
            catch (System.Exception e)
            {
                logError("stopExport", e);
            }
        }

        //CON_EVENTS_STARTS
        public Boolean IsSlotFilled(Int16 pnSlotNo)
        {
            try
            {
                // Returns false only for an in-range slot whose ZerverIP is null or empty; a slot
                // number at or above the camera count returns true. With Two cameras, slot 3
                // returns true without reading the array. An exception shows a dialog and returns
                // false.
                if ((pnSlotNo < (short)enumTotalCamera)
                    && ((expCtrlArray[pnSlotNo].ZerverIP == null)
                    || (expCtrlArray[pnSlotNo].ZerverIP.Length == 0)))
                {
                    return false;
                }
                return true;
            }
            catch (System.Exception e)
            {
                showError("IsSlotFilled: " + e.ToString());
                return false;
            }
        }
        //CON_EVENTS_ENDS

        //EXPORT_PAGE_CHANGES_513963S_STARTS

        public void setThemeinPlayer(Int16 psiTheme)
        {
            // Passes the numeric theme to each slot below the count with no try, so a slot error
            // reaches the caller.
            for (short slot = 0; slot < (short)enumTotalCamera; slot++)
            {
                expCtrlArray[slot].THEME = psiTheme;
            }
        }

        public void setBackBackColor(System.Drawing.Color pColor)
        {
            try
            {
                // The try wraps the loop, so the first slot that fails stops the rest and shows a
                // generic warning.
                for (short slot = 0; slot < (short)enumTotalCamera; slot++)
                {
                    expCtrlArray[slot].BackColor = pColor;
                }
            }
            catch
            {
                showError("setPlaybackBackColor");
            }
                
        }
       //EXPORT_PAGE_CHANGES_513963S_ENDS
    }
}
