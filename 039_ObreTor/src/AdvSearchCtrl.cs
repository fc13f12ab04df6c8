/*
 * Hosts a split-panel control for searching recorded video from one camera: a left panel where the
 * user marks grid cells over a snapshot and picks a date and time range, and a right panel that
 * lists the matched intervals and plays them back. init must run first; it stores the server and
 * camera settings, creates the CGI helper, loads a snapshot and fills the time combos with the
 * last five minutes. btnSearch_Click splits the range across one or two background threads, each
 * running its own QuickSearch over one slice. OnSearchThreadEnd merges their results into
 * cmbSearchRes and two parallel start/end lists. Picking a result replays that interval in the
 * playback control, and btnStop_Click aborts the threads and collects whatever each searcher had
 * found so far.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using System.Runtime.InteropServices;
using System.Diagnostics;
using static PelneMex.CommonLib;
using com.mivibex.Playback;
using ValroRia;
using JaldeVan;
using GaldaNia;

namespace ObreTor
{
	/// <summary>
	/// UserControl whose state is shared between the UI thread and the search threads; the fields
	/// below are written by init and btnSearch_Click and read by the workers.
	/// </summary>
	public class AdvSearchCtrl : System.Windows.Forms.UserControl
	{

		#region Variables

		/// <summary>
		/// Machine-wide application data folder, combined with a fixed subfolder and the product
		/// name below using a forward slash separator.
		/// </summary>
		private static string AppDataPath = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
		private static string AppStartupPath = AppDataPath + "/MiviBex/" + Application.ProductName;

		/// <summary>
		/// Upper bound in milliseconds that stopSearchThread waits in Join for each aborted search
		/// thread.
		/// </summary>
		private				const int			TIMEOUT5SEC												= 5000;
		private				const int			SERVERTIMEOUT											= 5000;
		/// <summary>
		/// Width of the parameter panel; showLeftPanel also sets the whole control to this width
		/// when that panel is shown.
		/// </summary>
		private				const int			LEFTWIDTH												= 400;
		/// <summary>
		/// Width of the results/video panel; showLeftPanel sets the control to this width when the
		/// video panel is shown.
		/// </summary>
		private				const int			RIGHTWIDTH												= 430;
		private				const int			SPLITTERWIDTH											= 3;
		private				const int			BYTESTOREAD												= 225;
		private				const string		CONTENT_LENGTH_HEADER_PREFIX							= "Content-Length: ";
		private				const int			NUM_OF_THREADS											= 2;
		private				const int			IMGBYTESTOREAD											= 225;
		/// <summary>
		/// Camera index, -1 until init accepts an MJPEG camera; btnSearch_Click refuses to search
		/// while it is negative.
		/// </summary>
		private				int					miCamIndex												= -1;
		private				string				msProtocolPrefix										= "http://";
		/// <summary>
		/// Low-resolution grid size; rbLowRes applies it to gridSelect and txtResWidth/txtResHeight
		/// overwrite it while Low is checked.
		/// </summary>
		private				int					miLowResWidth											= 161;
		private				int					miLowResHeight											= 121;
		/// <summary>
		/// Medium size, also the size every snapshot is scaled to in setImageInGrid before it
		/// becomes the grid background.
		/// </summary>
		private				int					miMedResWidth											= 320;
		private				int					miMedResHeight											= 240;
		/// <summary>
		/// One thread per search slice; element i is named i.ToString(), and that name is how
		/// searchForMotion finds its slice and its QuickSearch.
		/// </summary>
		private				Thread[]			mtSearchThread											= null;
		/// <summary>
		/// Empty string after init is called for a non-MJPEG codec; both search and snapshot
		/// buttons treat null or empty as uninitialized.
		/// </summary>
		private				string				mstrZerverIP											= null;
		private				string				mstrZerverName											= null;
		private				string				mstrCameraName											= null;
		private				string				mstrCameraBrand											= null;
		private				string				mstrUserName											= null;
		private				string				mstrPassword											= null;
		private				bool				mbUseIpp												= false;
		private				bool				mbMegaPixelCamera										= false;
		private				int					miFishEyeCam											= 0;
		/// <summary>
		/// True searches for motion, false for an object; kept in step with the two radio buttons,
		/// which default to Object.
		/// </summary>
		private				bool				mbSearchForMotion										= false;
		/// <summary>
		/// Number of search threads, 1 or 2, set by chkThreaded and fixed into the arrays each time
		/// a search starts.
		/// </summary>
		private				int					miThreadCount											= 1;
		/// <summary>
		/// Counts finished threads; reset to 0 before the threads start and incremented under lock
		/// in OnSearchThreadEnd.
		/// </summary>
		private				int					miThreadsCompleted										= 0;
		private             VideoCodec          mVideoCodec;
		/// <summary>
		/// Parallel lists: index i of each holds the start and end of the result shown as item i in
		/// cmbSearchRes.
		/// </summary>
		private				ArrayList			malSearchStartTime,malSearchEndTime;
		/// <summary>
		/// Full search range, written on the UI thread before the threads are started so each
		/// worker reads the final values.
		/// </summary>
		private				DateTime			mdtStartTime,mdtEndTime;
		private             VZCGIControl        mobjVZCgi                                               = null;
        /// <summary>
        /// One searcher per thread, indexed like mtSearchThread; set to null by btnStop_Click after
        /// its results are collected.
        /// </summary>
        private             ArrayList           malQSearch                                              = null;
        /// <summary>
        /// Offset in ticks passed to each searcher and applied to timed snapshots; the sign comes
        /// from mbAddVZOffset.
        /// </summary>
        private             long                mlVZTimeOffset                                          = 0;
        private             bool                mbAddVZOffset                                           = true;

		//The following ones are form components

		private System.Windows.Forms.RadioButton		rbLowRes;
		private System.Windows.Forms.Label				lblImageRes;
		private System.Windows.Forms.RadioButton		rbMediumRes;
		private GaldaNia.GridControl gridSelect;
		private System.Windows.Forms.Label				lblGridSize;
		private System.Windows.Forms.Label				lblGridSizeX;
		private System.Windows.Forms.TextBox			txtGridSizeX;
		private System.Windows.Forms.TextBox			txtGridSizeY;
		private System.Windows.Forms.Label				lblGridSizeY;
		private System.Windows.Forms.Label				lblSearchResults;
		private System.Windows.Forms.DateTimePicker		dtPickDate;
		private System.Windows.Forms.Label				lblDate;
		private System.Windows.Forms.ComboBox			cmbStartMin;
		private System.Windows.Forms.ComboBox			cmbStartHour;
		private System.Windows.Forms.Label				lblColon1;
		private System.Windows.Forms.Label				lblStartTime;
		private System.Windows.Forms.Label				lblEndTime;
		private System.Windows.Forms.Label				label4;
		private System.Windows.Forms.ComboBox			cmbEndMin;
		private System.Windows.Forms.ComboBox			cmbEndHour;
		private System.Windows.Forms.Panel				panelLeft;
		private System.Windows.Forms.Label				label1;
		private System.Windows.Forms.TextBox			txtResWidth;
		private System.Windows.Forms.TextBox			txtResHeight;
		private System.Windows.Forms.Splitter			splitterLeftRight;
		private System.Windows.Forms.Button				btnHideLeft;
		private System.Windows.Forms.Button				btnHideFill;
		private System.Windows.Forms.Panel				panelVideo;
		private System.Windows.Forms.StatusBarPanel		panelSearchStatus;
		private System.Windows.Forms.StatusBar			sbCamName;
		private System.Windows.Forms.StatusBarPanel		panelCamName;
		private System.Windows.Forms.Button				btnSearch;
		private System.Windows.Forms.Button				btnStop;
		private System.Windows.Forms.Label				lblSrhFor;
		private System.Windows.Forms.RadioButton		rbMotion;
		private System.Windows.Forms.RadioButton		rbObject;
		private System.Windows.Forms.ToolTip			toolTip1;
		private System.Windows.Forms.StatusBar			sbSearchStatus;
		private System.Windows.Forms.Button				btnGetSnapshot;
		private System.Windows.Forms.PictureBox			picGridImg;
		private System.Windows.Forms.CheckBox			chkThreaded;
		private System.Windows.Forms.ComboBox			cmbSearchRes;
		private System.Windows.Forms.TextBox			txtWidth;
		private System.Windows.Forms.TextBox			txtHeight;
        private System.Windows.Forms.StatusBarPanel     panelSearchStatus1;
		private System.Windows.Forms.DateTimePicker		dtPickEndDate;
		private System.Windows.Forms.Label				label2;
		private System.ComponentModel.IContainer		components;
		private com.mivibex.Playback.PelreTec mivibexStrPlayback1;
		#endregion

		/// <summary>
		/// Builds the designer layout, then sets up the playback control's buttons for the idle
		/// state before init is called.
		/// </summary>
		public AdvSearchCtrl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Turns off the cross-thread check process-wide so the search threads can write status
			// text, the cursor and cmbSearchRes directly without an InvalidOperationException.
			System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;
			
			//to Disable all buttons except for Search button which is shown by  default
			mivibexStrPlayback1.showButtons(true,false, false,	true,true,true,false);

		}

		
		#region	 Declare a custom delegate for the custom event Called by the parent
		/// <summary>
		/// Raised when something is dropped on gridSelect; gridSelect_DragDrop forwards the sender
		/// and args unchanged.
		/// </summary>
		[Category("Custom")]  
		[Description("Fires when the mouse is Dragged and dropped in the Gridcontrol")]  
		public event DragEventHandler GridControlDragDrop;
		#endregion

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only on an explicit Dispose are the designer components released; the finalizer path
			// goes straight to the base class.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components					= new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdvSearchCtrl));
            this.rbLowRes					= new System.Windows.Forms.RadioButton();
			this.lblImageRes				= new System.Windows.Forms.Label();
			this.rbMediumRes				= new System.Windows.Forms.RadioButton();
			this.lblGridSize				= new System.Windows.Forms.Label();
			this.lblGridSizeX				= new System.Windows.Forms.Label();
			this.txtGridSizeX				= new System.Windows.Forms.TextBox();
			this.txtGridSizeY				= new System.Windows.Forms.TextBox();
			this.lblGridSizeY				= new System.Windows.Forms.Label();
			this.lblSearchResults			= new System.Windows.Forms.Label();
			this.dtPickDate					= new System.Windows.Forms.DateTimePicker();
			this.lblDate					= new System.Windows.Forms.Label();
			this.cmbStartMin				= new System.Windows.Forms.ComboBox();
			this.cmbStartHour				= new System.Windows.Forms.ComboBox();
			this.lblColon1					= new System.Windows.Forms.Label();
			this.lblStartTime				= new System.Windows.Forms.Label();
			this.lblEndTime					= new System.Windows.Forms.Label();
			this.label4						= new System.Windows.Forms.Label();
			this.cmbEndMin					= new System.Windows.Forms.ComboBox();
			this.cmbEndHour					= new System.Windows.Forms.ComboBox();
            this.cmbSearchRes				= new System.Windows.Forms.ComboBox();
			this.panelLeft					= new System.Windows.Forms.Panel();
			this.label2						= new System.Windows.Forms.Label();
			this.dtPickEndDate				= new System.Windows.Forms.DateTimePicker();
			this.txtHeight					= new System.Windows.Forms.TextBox();
			this.txtWidth					= new System.Windows.Forms.TextBox();
			this.picGridImg					= new System.Windows.Forms.PictureBox();
			this.chkThreaded				= new System.Windows.Forms.CheckBox();
			this.btnGetSnapshot				= new System.Windows.Forms.Button();
			this.rbObject					= new System.Windows.Forms.RadioButton();
			this.rbMotion					= new System.Windows.Forms.RadioButton();
			this.lblSrhFor					= new System.Windows.Forms.Label();
			this.btnStop					= new System.Windows.Forms.Button();
			this.sbCamName					= new System.Windows.Forms.StatusBar();
			this.panelCamName				= new System.Windows.Forms.StatusBarPanel();
			this.panelSearchStatus1			= new System.Windows.Forms.StatusBarPanel();
			this.btnHideLeft				= new System.Windows.Forms.Button();
			this.label1						= new System.Windows.Forms.Label();
			this.txtResHeight				= new System.Windows.Forms.TextBox();
			this.txtResWidth				= new System.Windows.Forms.TextBox();
			this.btnSearch					= new System.Windows.Forms.Button();
			this.gridSelect					= new GaldaNia.GridControl();
			this.sbSearchStatus				= new System.Windows.Forms.StatusBar();
			this.panelSearchStatus			= new System.Windows.Forms.StatusBarPanel();
			this.splitterLeftRight			= new System.Windows.Forms.Splitter();
			this.panelVideo					= new System.Windows.Forms.Panel();
			this.mivibexStrPlayback1		= new com.mivibex.Playback.PelreTec();
			this.btnHideFill				= new System.Windows.Forms.Button();
			this.toolTip1					= new System.Windows.Forms.ToolTip(this.components);

			this.panelLeft.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.picGridImg)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelCamName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelSearchStatus1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.panelSearchStatus)).BeginInit();
			this.panelVideo.SuspendLayout();
			this.SuspendLayout();

			// 
			// rbLowRes
			// 
			this.rbLowRes.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rbLowRes.Location = new System.Drawing.Point(136, 376);
			this.rbLowRes.Name = "rbLowRes";
			this.rbLowRes.Size = new System.Drawing.Size(56, 24);
			this.rbLowRes.TabIndex = 1;
			this.rbLowRes.Text = "Low";
			this.rbLowRes.Visible = false;
			this.rbLowRes.CheckedChanged += new System.EventHandler(this.rbLowRes_CheckedChanged);
			// 
			// lblImageRes
			// 
			this.lblImageRes.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblImageRes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblImageRes.Location = new System.Drawing.Point(32, 376);
			this.lblImageRes.Name = "lblImageRes";
			this.lblImageRes.Size = new System.Drawing.Size(104, 24);
			this.lblImageRes.TabIndex = 2;
			this.lblImageRes.Text = "Image Resolution:";
			this.lblImageRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblImageRes.Visible = false;
			// 
			// rbMediumRes
			// 
			this.rbMediumRes.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rbMediumRes.Location = new System.Drawing.Point(200, 376);
			this.rbMediumRes.Name = "rbMediumRes";
			this.rbMediumRes.Size = new System.Drawing.Size(64, 24);
			this.rbMediumRes.TabIndex = 3;
			this.rbMediumRes.Text = "Medium";
			this.rbMediumRes.Visible = false;
			this.rbMediumRes.CheckedChanged += new System.EventHandler(this.rbMediumRes_CheckedChanged);
			// 
			// lblGridSize
			// 
			this.lblGridSize.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblGridSize.Location = new System.Drawing.Point(8, 260);
			this.lblGridSize.Name = "lblGridSize";
			this.lblGridSize.Size = new System.Drawing.Size(54, 24);
			this.lblGridSize.TabIndex = 5;
			this.lblGridSize.Text = "Grid Size:";
			this.lblGridSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblGridSizeX
			// 
			this.lblGridSizeX.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblGridSizeX.Location = new System.Drawing.Point(64, 264);
			this.lblGridSizeX.Name = "lblGridSizeX";
			this.lblGridSizeX.Size = new System.Drawing.Size(24, 16);
			this.lblGridSizeX.TabIndex = 6;
			this.lblGridSizeX.Text = "X";
			this.lblGridSizeX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// txtGridSizeX
			// 
			this.txtGridSizeX.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.txtGridSizeX.Location = new System.Drawing.Point(88, 262);
			this.txtGridSizeX.Name = "txtGridSizeX";
			this.txtGridSizeX.Size = new System.Drawing.Size(32, 20);
			this.txtGridSizeX.TabIndex = 7;
			this.txtGridSizeX.Text = "20";
			this.txtGridSizeX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.txtGridSizeX.TextChanged += new System.EventHandler(this.txtGridSizeX_TextChanged);
			this.txtGridSizeX.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtGridSizeX_KeyPress);
			// 
			// txtGridSizeY
			// 
			this.txtGridSizeY.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.txtGridSizeY.Location = new System.Drawing.Point(152, 262);
			this.txtGridSizeY.Name = "txtGridSizeY";
			this.txtGridSizeY.Size = new System.Drawing.Size(32, 20);
			this.txtGridSizeY.TabIndex = 9;
			this.txtGridSizeY.Text = "20";
			this.txtGridSizeY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.txtGridSizeY.TextChanged += new System.EventHandler(this.txtGridSizeY_TextChanged);
			this.txtGridSizeY.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtGridSizeY_KeyPress);
			// 
			// lblGridSizeY
			// 
			this.lblGridSizeY.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblGridSizeY.Location = new System.Drawing.Point(128, 264);
			this.lblGridSizeY.Name = "lblGridSizeY";
			this.lblGridSizeY.Size = new System.Drawing.Size(24, 16);
			this.lblGridSizeY.TabIndex = 8;
			this.lblGridSizeY.Text = "Y";
			this.lblGridSizeY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblSearchResults
			// 
			this.lblSearchResults.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblSearchResults.Location = new System.Drawing.Point(8, 320);
			this.lblSearchResults.Name = "lblSearchResults";
			this.lblSearchResults.Size = new System.Drawing.Size(84, 24);
			this.lblSearchResults.TabIndex = 11;
			this.lblSearchResults.Text = "Search Results:";
			this.lblSearchResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dtPickDate
			// 
			this.dtPickDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.dtPickDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtPickDate.Location = new System.Drawing.Point(16, 304);
			this.dtPickDate.Name = "dtPickDate";
			this.dtPickDate.Size = new System.Drawing.Size(88, 20);
			this.dtPickDate.TabIndex = 12;
			// 
			// lblDate
			// 
			this.lblDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblDate.Location = new System.Drawing.Point(16, 288);
			this.lblDate.Name = "lblDate";
			this.lblDate.Size = new System.Drawing.Size(64, 12);
			this.lblDate.TabIndex = 13;
			this.lblDate.Text = "Start Date:";
			this.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// cmbStartMin
			// 
			this.cmbStartMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbStartMin.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmbStartMin.Items.AddRange(new object[] {
															 "00",
															 "01",
															 "02",
															 "03",
															 "04",
															 "05",
															 "06",
															 "07",
															 "08",
															 "09",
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
															 "59"});
			this.cmbStartMin.Location = new System.Drawing.Point(168, 304);
			this.cmbStartMin.Name = "cmbStartMin";
			this.cmbStartMin.Size = new System.Drawing.Size(36, 22);
			this.cmbStartMin.TabIndex = 15;
			// 
			// cmbStartHour
			// 
			this.cmbStartHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbStartHour.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmbStartHour.Items.AddRange(new object[] {
															  "00",
															  "01",
															  "02",
															  "03",
															  "04",
															  "05",
															  "06",
															  "07",
															  "08",
															  "09",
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
															  "23"});
			this.cmbStartHour.Location = new System.Drawing.Point(120, 304);
			this.cmbStartHour.Name = "cmbStartHour";
			this.cmbStartHour.Size = new System.Drawing.Size(37, 22);
			this.cmbStartHour.TabIndex = 14;
			// 
			// lblColon1
			// 
			this.lblColon1.BackColor = System.Drawing.Color.Transparent;
			this.lblColon1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblColon1.ForeColor = System.Drawing.Color.Black;
			this.lblColon1.Location = new System.Drawing.Point(160, 304);
			this.lblColon1.Name = "lblColon1";
			this.lblColon1.Size = new System.Drawing.Size(8, 16);
			this.lblColon1.TabIndex = 16;
			this.lblColon1.Text = ":";
			// 
			// lblStartTime
			// 
			this.lblStartTime.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblStartTime.Location = new System.Drawing.Point(120, 288);
			this.lblStartTime.Name = "lblStartTime";
			this.lblStartTime.Size = new System.Drawing.Size(64, 12);
			this.lblStartTime.TabIndex = 17;
			this.lblStartTime.Text = "Start Time:";
			this.lblStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblEndTime
			// 
			this.lblEndTime.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblEndTime.Location = new System.Drawing.Point(120, 328);
			this.lblEndTime.Name = "lblEndTime";
			this.lblEndTime.Size = new System.Drawing.Size(56, 12);
			this.lblEndTime.TabIndex = 21;
			this.lblEndTime.Text = "End Time:";
			this.lblEndTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label4
			// 
			this.label4.BackColor = System.Drawing.Color.Transparent;
			this.label4.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label4.ForeColor = System.Drawing.Color.Black;
			this.label4.Location = new System.Drawing.Point(160, 344);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(8, 16);
			this.label4.TabIndex = 20;
			this.label4.Text = ":";
			// 
			// cmbEndMin
			// 
			this.cmbEndMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbEndMin.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmbEndMin.Items.AddRange(new object[] {
														   "00",
														   "01",
														   "02",
														   "03",
														   "04",
														   "05",
														   "06",
														   "07",
														   "08",
														   "09",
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
														   "59"});
			this.cmbEndMin.Location = new System.Drawing.Point(168, 344);
			this.cmbEndMin.Name = "cmbEndMin";
			this.cmbEndMin.Size = new System.Drawing.Size(36, 22);
			this.cmbEndMin.TabIndex = 19;
			// 
			// cmbEndHour
			// 
			this.cmbEndHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbEndHour.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmbEndHour.Items.AddRange(new object[] {
															"00",
															"01",
															"02",
															"03",
															"04",
															"05",
															"06",
															"07",
															"08",
															"09",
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
															"23"});
			this.cmbEndHour.Location = new System.Drawing.Point(120, 344);
			this.cmbEndHour.Name = "cmbEndHour";
			this.cmbEndHour.Size = new System.Drawing.Size(37, 22);
			this.cmbEndHour.TabIndex = 18;
			// 
			// cmbSearchRes
			// 
			this.cmbSearchRes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSearchRes.Enabled = false;
			this.cmbSearchRes.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmbSearchRes.Location = new System.Drawing.Point(96, 320);
			this.cmbSearchRes.Name = "cmbSearchRes";
			this.cmbSearchRes.Size = new System.Drawing.Size(328, 22);
			this.cmbSearchRes.TabIndex = 23;
			this.cmbSearchRes.SelectedIndexChanged += new System.EventHandler(this.cmbSearchRes_SelectedIndexChanged);
			// 
			// panelLeft
			// 
			this.panelLeft.Controls.Add(this.label2);
			this.panelLeft.Controls.Add(this.dtPickEndDate);
			this.panelLeft.Controls.Add(this.txtHeight);
			this.panelLeft.Controls.Add(this.txtWidth);
			this.panelLeft.Controls.Add(this.picGridImg);
			this.panelLeft.Controls.Add(this.chkThreaded);
			this.panelLeft.Controls.Add(this.btnGetSnapshot);
			this.panelLeft.Controls.Add(this.rbObject);
			this.panelLeft.Controls.Add(this.rbMotion);
			this.panelLeft.Controls.Add(this.lblSrhFor);
			this.panelLeft.Controls.Add(this.btnStop);
			this.panelLeft.Controls.Add(this.sbCamName);
			this.panelLeft.Controls.Add(this.btnHideLeft);
			this.panelLeft.Controls.Add(this.label1);
			this.panelLeft.Controls.Add(this.txtResHeight);
			this.panelLeft.Controls.Add(this.txtResWidth);
			this.panelLeft.Controls.Add(this.rbLowRes);
			this.panelLeft.Controls.Add(this.cmbStartMin);
			this.panelLeft.Controls.Add(this.cmbStartHour);
			this.panelLeft.Controls.Add(this.lblColon1);
			this.panelLeft.Controls.Add(this.lblStartTime);
			this.panelLeft.Controls.Add(this.lblEndTime);
			this.panelLeft.Controls.Add(this.label4);
			this.panelLeft.Controls.Add(this.cmbEndMin);
			this.panelLeft.Controls.Add(this.cmbEndHour);
			this.panelLeft.Controls.Add(this.btnSearch);
			this.panelLeft.Controls.Add(this.lblGridSizeY);
			this.panelLeft.Controls.Add(this.dtPickDate);
			this.panelLeft.Controls.Add(this.txtGridSizeY);
			this.panelLeft.Controls.Add(this.lblDate);
			this.panelLeft.Controls.Add(this.txtGridSizeX);
			this.panelLeft.Controls.Add(this.lblGridSizeX);
			this.panelLeft.Controls.Add(this.lblGridSize);
			this.panelLeft.Controls.Add(this.rbMediumRes);
			this.panelLeft.Controls.Add(this.lblImageRes);
			this.panelLeft.Controls.Add(this.gridSelect);
			this.panelLeft.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelLeft.Location = new System.Drawing.Point(0, 0);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Size = new System.Drawing.Size(LEFTWIDTH, 392);
			this.panelLeft.TabIndex = 25;
			// 
			// label2
			// 
			this.label2.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.Location = new System.Drawing.Point(16, 328);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(56, 12);
			this.label2.TabIndex = 38;
			this.label2.Text = "End Date:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dtPickEndDate
			// 
			this.dtPickEndDate.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.dtPickEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtPickEndDate.Location = new System.Drawing.Point(16, 344);
			this.dtPickEndDate.Name = "dtPickEndDate";
			this.dtPickEndDate.Size = new System.Drawing.Size(88, 20);
			this.dtPickEndDate.TabIndex = 37;
			// 
			// txtHeight
			// 
			this.txtHeight.Location = new System.Drawing.Point(352, 200);
			this.txtHeight.Name = "txtHeight";
			this.txtHeight.Size = new System.Drawing.Size(40, 20);
			this.txtHeight.TabIndex = 36;
			this.txtHeight.Text = "240";
			this.txtHeight.Visible = false;
			this.txtHeight.WordWrap = false;
			// 
			// txtWidth
			// 
			this.txtWidth.Location = new System.Drawing.Point(352, 168);
			this.txtWidth.Name = "txtWidth";
			this.txtWidth.Size = new System.Drawing.Size(40, 20);
			this.txtWidth.TabIndex = 35;
			this.txtWidth.Text = "320";
			this.txtWidth.Visible = false;
			this.txtWidth.WordWrap = false;
			// 
			// picGridImg
			// 
			this.picGridImg.Image = ((System.Drawing.Image)(resources.GetObject("picGridImg.Image")));
			this.picGridImg.Location = new System.Drawing.Point(368, 336);
			this.picGridImg.Name = "picGridImg";
			this.picGridImg.Size = new System.Drawing.Size(24, 24);
			this.picGridImg.TabIndex = 34;
			this.picGridImg.TabStop = false;
			this.picGridImg.Visible = false;
			// 
			// chkThreaded
			// 
			this.chkThreaded.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.chkThreaded.Location = new System.Drawing.Point(320, 304);
			this.chkThreaded.Name = "chkThreaded";
			this.chkThreaded.Size = new System.Drawing.Size(72, 16);
			this.chkThreaded.TabIndex = 33;
			this.chkThreaded.Text = "Threaded";
			this.chkThreaded.Visible = false;
			this.chkThreaded.CheckedChanged += new System.EventHandler(this.chkThreaded_CheckedChanged);
			// 
			// btnGetSnapshot
			// 
			this.btnGetSnapshot.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnGetSnapshot.Location = new System.Drawing.Point(224, 304);
			this.btnGetSnapshot.Name = "btnGetSnapshot";
			this.btnGetSnapshot.Size = new System.Drawing.Size(88, 22);
			this.btnGetSnapshot.TabIndex = 32;
			this.btnGetSnapshot.Text = "Get Snapshot";
			this.toolTip1.SetToolTip(this.btnGetSnapshot, "Gets snapshot from the specified start time");
			this.btnGetSnapshot.Click += new System.EventHandler(this.btnGetSnapshot_Click);
			// 
			// rbObject
			// 
			this.rbObject.Checked = true;
			this.rbObject.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rbObject.Location = new System.Drawing.Point(336, 260);
			this.rbObject.Name = "rbObject";
			this.rbObject.Size = new System.Drawing.Size(56, 24);
			this.rbObject.TabIndex = 31;
			this.rbObject.TabStop = true;
			this.rbObject.Text = "Object";
			this.rbObject.CheckedChanged += new System.EventHandler(this.rbObject_CheckedChanged);
			// 
			// rbMotion
			// 
			this.rbMotion.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rbMotion.Location = new System.Drawing.Point(272, 260);
			this.rbMotion.Name = "rbMotion";
			this.rbMotion.Size = new System.Drawing.Size(56, 24);
			this.rbMotion.TabIndex = 30;
			this.rbMotion.Text = "Motion";
			this.rbMotion.CheckedChanged += new System.EventHandler(this.rbMotion_CheckedChanged);
			// 
			// lblSrhFor
			// 
			this.lblSrhFor.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblSrhFor.Location = new System.Drawing.Point(200, 260);
			this.lblSrhFor.Name = "lblSrhFor";
			this.lblSrhFor.Size = new System.Drawing.Size(64, 24);
			this.lblSrhFor.TabIndex = 29;
			this.lblSrhFor.Text = "Search For:";
			this.lblSrhFor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// btnStop
			// 
			this.btnStop.BackColor = System.Drawing.Color.Transparent;
			this.btnStop.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnStop.Image = ((System.Drawing.Image)(resources.GetObject("btnStop.Image")));
			this.btnStop.ImageAlign = System.Drawing.ContentAlignment.BottomRight;
			this.btnStop.Location = new System.Drawing.Point(288, 344);
			this.btnStop.Name = "btnStop";
			this.btnStop.Size = new System.Drawing.Size(24, 22);
			this.btnStop.TabIndex = 28;
			this.toolTip1.SetToolTip(this.btnStop, "Stop Searching");
			this.btnStop.UseVisualStyleBackColor = false;
			this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
			// 
			// sbCamName
			// 
			this.sbCamName.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.sbCamName.Location = new System.Drawing.Point(0, 370);
			this.sbCamName.Name = "sbCamName";
			this.sbCamName.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						 this.panelCamName,this.panelSearchStatus1});
			this.sbCamName.ShowPanels = true;
			this.sbCamName.Size = new System.Drawing.Size(LEFTWIDTH, 22);
			this.sbCamName.TabIndex = 27;
			// 
			// panelCamName
			// 
			this.panelCamName.Name = "panelCamName";
			this.panelCamName.Width = 225;
			// 
			// panelSearchStatus1
			// 
			this.panelSearchStatus1.Name = "panelSearchStatus1";
			this.panelSearchStatus1.Width = 225;
			// 
			// btnHideLeft
			// 
			this.btnHideLeft.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHideLeft.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnHideLeft.Location = new System.Drawing.Point(384, 0);
			this.btnHideLeft.Name = "btnHideLeft";
			this.btnHideLeft.Size = new System.Drawing.Size(16, 16);
			this.btnHideLeft.TabIndex = 26;
			this.btnHideLeft.Text = "X";
			this.toolTip1.SetToolTip(this.btnHideLeft, "view search results window");
			this.btnHideLeft.Click += new System.EventHandler(this.btnHideLeft_Click);
			// 
			// label1
			// 
			this.label1.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.Location = new System.Drawing.Point(312, 376);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(16, 16);
			this.label1.TabIndex = 25;
			this.label1.Text = "X";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.label1.Visible = false;
			// 
			// txtResHeight
			// 
			this.txtResHeight.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.txtResHeight.Location = new System.Drawing.Point(328, 376);
			this.txtResHeight.Name = "txtResHeight";
			this.txtResHeight.Size = new System.Drawing.Size(32, 20);
			this.txtResHeight.TabIndex = 24;
			this.txtResHeight.Text = "241";
			this.txtResHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.txtResHeight.Visible = false;
			this.txtResHeight.TextChanged += new System.EventHandler(this.txtResHeight_TextChanged);
			this.txtResHeight.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtResHeight_KeyPress);
			// 
			// txtResWidth
			// 
			this.txtResWidth.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.txtResWidth.Location = new System.Drawing.Point(280, 376);
			this.txtResWidth.Name = "txtResWidth";
			this.txtResWidth.Size = new System.Drawing.Size(32, 20);
			this.txtResWidth.TabIndex = 23;
			this.txtResWidth.Text = "321";
			this.txtResWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.txtResWidth.Visible = false;
			this.txtResWidth.TextChanged += new System.EventHandler(this.txtResWidth_TextChanged);
			this.txtResWidth.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtResWidth_KeyPress);
			// 
			// btnSearch
			// 
			this.btnSearch.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnSearch.Location = new System.Drawing.Point(224, 344);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(56, 22);
			this.btnSearch.TabIndex = 22;
			this.btnSearch.Text = "Search";
			this.toolTip1.SetToolTip(this.btnSearch, "Search for motion in the specified time interval");
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			// 
			// gridSelect
			// 
			this.gridSelect.AllowDrop = true;
			this.gridSelect.Anchor = System.Windows.Forms.AnchorStyles.Top;
			this.gridSelect.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("gridSelect.BackgroundImage")));
			this.gridSelect.gridSelectionMode = GaldaNia.GridSelectionMode.SELECT;
			this.gridSelect.GridSizeX = 20;
			this.gridSelect.GridSizeY = 20;
			this.gridSelect.Location = new System.Drawing.Point(24, 8);
			this.gridSelect.mode = GaldaNia.GaldaNiaMode.Search;
			this.gridSelect.Name = "gridSelect";
			this.gridSelect.Size = new System.Drawing.Size(321, 241);
			this.gridSelect.TabIndex = 0;
			this.gridSelect.DragDrop += new System.Windows.Forms.DragEventHandler(this.gridSelect_DragDrop);
			this.gridSelect.DragEnter += new System.Windows.Forms.DragEventHandler(this.gridSelect_DragEnter);
			// 
			// sbSearchStatus
			// 
			this.sbSearchStatus.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.sbSearchStatus.Location = new System.Drawing.Point(0, 370);
			this.sbSearchStatus.Name = "sbSearchStatus";
			this.sbSearchStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																							  this.panelSearchStatus});
			this.sbSearchStatus.ShowPanels = true;
			this.sbSearchStatus.Size = new System.Drawing.Size(RIGHTWIDTH, 22);
			this.sbSearchStatus.TabIndex = 26;
			this.sbSearchStatus.Text = "Object";
			// 
			// panelSearchStatus
			// 
			this.panelSearchStatus.Name = "panelSearchStatus";
			this.panelSearchStatus.Width = 500;
			// 
			// splitterLeftRight
			// 
			this.splitterLeftRight.BackColor = System.Drawing.SystemColors.Control;
			this.splitterLeftRight.Location = new System.Drawing.Point(LEFTWIDTH, 0);
			this.splitterLeftRight.Name = "splitterLeftRight";
			this.splitterLeftRight.Size = new System.Drawing.Size(SPLITTERWIDTH, 392);
			this.splitterLeftRight.TabIndex = 27;
			this.splitterLeftRight.TabStop = false;
			// 
			// panelVideo
			// 
			this.panelVideo.Controls.Add(this.mivibexStrPlayback1);
			this.panelVideo.Controls.Add(this.btnHideFill);
			this.panelVideo.Controls.Add(this.lblSearchResults);
			this.panelVideo.Controls.Add(this.cmbSearchRes);
			this.panelVideo.Controls.Add(this.sbSearchStatus);
			this.panelVideo.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelVideo.Location = new System.Drawing.Point(403, 0);
			this.panelVideo.Name = "panelVideo";
			this.panelVideo.Size = new System.Drawing.Size(RIGHTWIDTH, 392);
			this.panelVideo.TabIndex = 28;
			// 
			// mivibexStrPlayback1
			// 
			this.mivibexStrPlayback1.AllowDrop = true;
			this.mivibexStrPlayback1.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(224)), ((System.Byte)(224)), ((System.Byte)(224)));
			this.mivibexStrPlayback1.CameraBrand = null;
			this.mivibexStrPlayback1.CameraName = null;
			this.mivibexStrPlayback1.CamIndex = 0;
			this.mivibexStrPlayback1.CANDISPSEC = false;
			this.mivibexStrPlayback1.ClickEnabled = false;
			this.mivibexStrPlayback1.CURR_DISP_TIME = new System.DateTime(((long)(0)));
			this.mivibexStrPlayback1.CURRSPEED = 0;
			this.mivibexStrPlayback1.Cursor = System.Windows.Forms.Cursors.Hand;
			this.mivibexStrPlayback1.DownsampleWidth = 160;
			this.mivibexStrPlayback1.Encrypted = false;
			this.mivibexStrPlayback1.FIN_DISP_SEC = false;
			this.mivibexStrPlayback1.FishEyeCam = 0;
			this.mivibexStrPlayback1.FishEyePan = 0F;
			this.mivibexStrPlayback1.FishEyeTilt = 0F;
			this.mivibexStrPlayback1.FishEyeViewMode = 1;
			this.mivibexStrPlayback1.FishEyeZoom = 0.5F;
			this.mivibexStrPlayback1.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(224)), ((System.Byte)(224)), ((System.Byte)(224)));
			this.mivibexStrPlayback1.FORWARD = true;
			this.mivibexStrPlayback1.FPSLimit = 30;
			this.mivibexStrPlayback1.IsDownsample = false;
			this.mivibexStrPlayback1.Location = new System.Drawing.Point(16, 24);
			this.mivibexStrPlayback1.MegaPixelCamera = false;
			this.mivibexStrPlayback1.Name = "mivibexStrPlayback1";
			this.mivibexStrPlayback1.Password = null;
			this.mivibexStrPlayback1.PAUSE = false;
			this.mivibexStrPlayback1.SELECTED = false;
			this.mivibexStrPlayback1.SHOWLIVEVIDEO = false;
			this.mivibexStrPlayback1.ShowNextFrame = false;
			this.mivibexStrPlayback1.Size = new System.Drawing.Size(LEFTWIDTH, 288);
			this.mivibexStrPlayback1.StatusLblBackColor = System.Drawing.Color.FromArgb(((System.Byte)(224)), ((System.Byte)(224)), ((System.Byte)(224)));
			this.mivibexStrPlayback1.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.mivibexStrPlayback1.SyncPlayback = false;
			this.mivibexStrPlayback1.TabIndex = 28;
			this.mivibexStrPlayback1.THEME = ((System.Int16)(0));
			this.mivibexStrPlayback1.UserName = null;
			this.mivibexStrPlayback1.ViewFR = 0;
			this.mivibexStrPlayback1.ZerverIP = null;
			this.mivibexStrPlayback1.PbThread_End += new com.mivibex.Playback.PelreTec.PbThread_EndDownHandler(this.mivibexStrPlayback1_PbThread_End);
			// 
			// btnHideFill
			// 
			this.btnHideFill.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHideFill.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnHideFill.Location = new System.Drawing.Point(413, 0);
			this.btnHideFill.Name = "btnHideFill";
			this.btnHideFill.Size = new System.Drawing.Size(16, 16);
			this.btnHideFill.TabIndex = 27;
			this.btnHideFill.Text = "X";
			this.toolTip1.SetToolTip(this.btnHideFill, "view search param/grid window");
			this.btnHideFill.Click += new System.EventHandler(this.btnHideFill_Click);
			// 
			// AdvSearchCtrl
			// 
			this.AllowDrop = true;
			this.Controls.Add(this.panelVideo);
			this.Controls.Add(this.splitterLeftRight);
			this.Controls.Add(this.panelLeft);
			this.Name = "AdvSearchCtrl";
			this.Size = new System.Drawing.Size(840, 392);
			this.BackColorChanged += new System.EventHandler(this.AdvSearchCtrl_BackColorChanged);
			this.panelLeft.ResumeLayout(false);
			this.panelLeft.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.picGridImg)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelCamName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelSearchStatus1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.panelSearchStatus)).EndInit();
			this.panelVideo.ResumeLayout(false);
			this.ResumeLayout(false);

		}
        #endregion

		#region Public methods

		//camera brand will be initialized to null if called from other projects.
		public void init(string pstrZerverIP,string pstrZerverName,int piCamIndex,string pstrCameraName,
			string pstrCameraBrand,string pstrUserName,string pstrPassword,
			bool pbUseIpp, bool pbMegaPixelCamera, int piFishEyeCam, VideoCodec codec)
		{

            // The codec is stored even when it is rejected below, so the field always reflects the
            // last init call.
            mVideoCodec = codec;

            // For any codec but MJPEG, the IP is set to "". btnSearch_Click and
            // btnGetSnapshot_Click then treat the control as uninitialized.
            if (codec != VideoCodec.MJPEG)
            {
				// Blanks the IP and shows the placeholder grid image; none of the other camera
				// settings are stored on this path.
				this.mstrZerverIP = "";
				System.Windows.Forms.MessageBox.Show("Only MJPEG cameras are supported at present", "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				this.Cursor = Cursors.Default;
				this.gridSelect.BackgroundImage = this.picGridImg.Image;

            }
            else
            {
                this.mstrZerverIP = pstrZerverIP;
                this.mstrZerverName = pstrZerverName;
                this.miCamIndex = piCamIndex;
                this.mstrCameraName = pstrCameraName;
                this.mstrCameraBrand = pstrCameraBrand;
                this.mstrUserName = pstrUserName;
                this.mstrPassword = pstrPassword;
                this.mbUseIpp = pbUseIpp;
                this.mbMegaPixelCamera = pbMegaPixelCamera;
                this.miFishEyeCam = piFishEyeCam;

                // Fresh result lists and an empty combo, so results from a previous camera cannot
                // be selected.
                malSearchStartTime = new ArrayList();
                malSearchEndTime = new ArrayList();
                this.cmbSearchRes.Items.Clear();

                // The CGI helper gets the credentials before any snapshot or time request, since
                // every call below goes through it.
                mobjVZCgi = new VZCGIControl(pstrZerverIP);
                mobjVZCgi.USERNAME = mstrUserName;
                mobjVZCgi.PASSWORD = mstrPassword;

                mivibexStrPlayback1.init(pstrZerverIP, piCamIndex, pstrCameraName, mstrCameraBrand, pstrUserName,
                    pstrPassword, false, mbUseIpp, mbMegaPixelCamera, miFishEyeCam, true);

                // true asks for the live snapshot first; setImageInGrid falls back to a timed
                // snapshot or the placeholder.
                setImageInGrid(true);

                // Server time is preferred so the default range matches the recorder's clock; a
                // null reply or one containing "FAILURE" falls back to the local clock.
                string strVZServerTime = mobjVZCgi.getZerverTime((short)0);
                DateTime dtNow;
                if (strVZServerTime != null && strVZServerTime.IndexOf("FAILURE") < 0)
                {
                    dtNow = System.DateTime.Parse(strVZServerTime);
                }
                else
                {
                    dtNow = System.DateTime.Now;
                }

                // A snapshot from one minute before now is taken as the sign that the camera is
                // recording.
                if (mobjVZCgi.getSnapshot(this.miCamIndex, dtNow.AddMinutes(-1.0)) != null)
                {
                    setCamNameText(mstrCameraName + " on " + mstrZerverName + " (Recording)");
                }
                else
                {
                    setCamNameText(mstrCameraName + " on " + mstrZerverName + " (Not Recording)");
                }

                // Example: with dtNow at 14:03 the end combos show 14 and 03 and the start combos
                // 13 and 58, all on today's date.
                dtPickDate.Value = dtNow.Date;
				DateTime dtEndTime = dtNow;
                cmbEndHour.SelectedIndex = dtEndTime.Hour;
                cmbEndMin.SelectedIndex = dtEndTime.Minute;

                DateTime dtStartTime = dtEndTime.AddMinutes(-5);
                cmbStartHour.SelectedIndex = dtStartTime.Hour;
                cmbStartMin.SelectedIndex = dtStartTime.Minute;
            }
		}

		#endregion

		#region Private methods	and Event Handlers

		#region Resolution Control Handlers
		/// <summary>
		/// Applies the low size to the grid and echoes it into the size boxes, which in turn fire
		/// their TextChanged handlers.
		/// </summary>
		private void rbLowRes_CheckedChanged(object sender, System.EventArgs e)
		{
			if(rbLowRes.Checked.Equals(true))
			{
				gridSelect.Width = miLowResWidth;
				gridSelect.Height = miLowResHeight;

				txtResWidth.Text = miLowResWidth.ToString();
				txtResHeight.Text = miLowResHeight.ToString();
			}
		}
		
		/// <summary>
		/// Same as the Low handler but with the medium size; the medium fields are never changed by
		/// the text boxes.
		/// </summary>
		private void rbMediumRes_CheckedChanged(object sender, System.EventArgs e)
		{
			if(rbMediumRes.Checked.Equals(true))
			{
				gridSelect.Width = miMedResWidth;
				gridSelect.Height = miMedResHeight;

				txtResWidth.Text = miMedResWidth.ToString();
				txtResHeight.Text = miMedResHeight.ToString();
			}
		}

		/// <summary>
		/// An empty box is skipped so the user can clear it while typing; a value is stored only
		/// while Low is checked.
		/// </summary>
		private void txtResWidth_TextChanged(object sender, System.EventArgs e)
		{
			if(txtResWidth.Text != "")
			{
				if(rbLowRes.Checked.Equals(true))
				{
					miLowResWidth = int.Parse(txtResWidth.Text);
				}
				else
				{
					int	iIgnore = int.Parse(txtResWidth.Text);
				}
			}
		}

		/// <summary>
		/// Mirrors txtResWidth_TextChanged for the height.
		/// </summary>
		private void txtResHeight_TextChanged(object sender, System.EventArgs e)
		{
			if(txtResHeight.Text != "")
			{
				if(rbLowRes.Checked.Equals(true))
				{
					miLowResHeight = int.Parse(txtResHeight.Text);
				}
				else
				{
					int	iIgnore = int.Parse(txtResHeight.Text);
				}
			}
		}
		#endregion

		#region Grid Size Control Handlers
		/// <summary>
		/// Pushes the typed column count straight into the grid control; empty text leaves the
		/// previous count in place.
		/// </summary>
		private void txtGridSizeX_TextChanged(object sender, System.EventArgs e)
		{
			if(txtGridSizeX.Text != "")
			{
				gridSelect.GridSizeX = int.Parse(txtGridSizeX.Text);
			}
		}

		/// <summary>
		/// Same as the X handler, for the row count.
		/// </summary>
		private void txtGridSizeY_TextChanged(object sender, System.EventArgs e)
		{
			if(txtGridSizeY.Text != "")
			{
				gridSelect.GridSizeY = int.Parse(txtGridSizeY.Text);
			}
		}
		#endregion

		#region Radiobutton Search Option Selector
		/// <summary>
		/// Both radio handlers fire on each switch; either way the field ends up equal to
		/// rbMotion.Checked.
		/// </summary>
		private void rbMotion_CheckedChanged(object sender, System.EventArgs e)
		{
			mbSearchForMotion = rbMotion.Checked;
		}

		private void rbObject_CheckedChanged(object sender, System.EventArgs e)
		{
			mbSearchForMotion = !rbObject.Checked;
		}
		#endregion

		#region Search methods
		/// <summary>
		/// Starts a new search: stops any running one, clears old results, builds one searcher and
		/// one thread per slice, then swaps to the video panel.
		/// </summary>
		private void btnSearch_Click(object sender, System.EventArgs e)
		{
            try
            {
                // Requires an accepted init: a non-empty IP and a camera index of zero or more.
                if (this.mstrZerverIP != null && this.mstrZerverIP != "" && this.miCamIndex >= 0)
                {
                    if (this.checkHourMinValidity().Equals(true))
                    {
                        // Playback is stopped and set forward so no old clip runs while new
                        // results arrive.
                        this.mivibexStrPlayback1.stopPlayback();
                        this.mivibexStrPlayback1.FORWARD = true;

                        stopSearchThread(); //Stop the previous search before its threads and results are replaced.
                        malSearchStartTime.Clear();
                        malSearchEndTime.Clear();
                        cmbSearchRes.Items.Clear();
                        mtSearchThread = new Thread[miThreadCount];
                        malQSearch = new ArrayList(miThreadCount);

                        for (int i = 0; i < miThreadCount; i++)
                        {
                            ValroRia.QuickSearch q = new ValroRia.QuickSearch();
                            // Each searcher gets its own copy of the selected cells taken at click
                            // time, so later grid edits do not reach a running search.
                            q.setSearchGrid(gridSelect.getSelGridArray());
                            // The search size comes from the hidden txtWidth/txtHeight boxes, 320
                            // by 240 by default.
                            q.init(mstrZerverIP, miCamIndex, mstrCameraName, mstrUserName, mstrPassword, int.Parse(txtWidth.Text), int.Parse(txtHeight.Text), mbSearchForMotion);
                            malQSearch.Add(q);
                        }

                        // Start uses the start date picker with the start combos, end uses the end
                        // date picker with the end combos; seconds are always 0.
                        mdtStartTime = new DateTime(dtPickDate.Value.Year, dtPickDate.Value.Month, dtPickDate.Value.Day, int.Parse(cmbStartHour.Text), int.Parse(cmbStartMin.Text), 0);
                        mdtEndTime = new DateTime(dtPickEndDate.Value.Year, dtPickEndDate.Value.Month, dtPickEndDate.Value.Day, int.Parse(cmbEndHour.Text), int.Parse(cmbEndMin.Text), 0);

                        miThreadsCompleted = 0;

                        for (int i = 0; i < miThreadCount; i++)
                        {
                            // Every thread runs the same method; it tells its slice apart by the
                            // name set on the next line.
                            mtSearchThread[i] = new Thread(new ThreadStart(searchForMotion));
                            mtSearchThread[i].Name = i.ToString();
                            // Background threads do not keep the process alive if the host closes
                            // mid-search.
                            mtSearchThread[i].IsBackground = true;
                            mtSearchThread[i].Start();
                            showLeftPanel(false);
                        }

                        if (mbSearchForMotion.Equals(true))
                        {
                            setSearchStatusText("Searching for motion in the specified time frame...");
                        }
                        else
                        {
                            setSearchStatusText("Searching for object in the specified time frame...");
                        }
                        // searchForMotion sets the cursor back to default when its thread finishes
                        // or stops.
                        this.Cursor = Cursors.WaitCursor;
                    }
                    else
                    {
                        showError("check the time frame for search");
                    }
                }
                else
                {
                    showError("Smart Search Control Uninitialized");
                }
            }
            catch (Exception ex)
            {
                logError("Search_Click", ex);
            }
		}
		/// <summary>
		/// True only when all four combos have a value and the start time of day is before the end,
		/// e.g. 10:05 to 10:20 passes, 10:20 to 10:20 fails; the date pickers are not consulted.
		/// </summary>
		private bool checkHourMinValidity()
		{
			if(cmbStartHour.Text != "" && cmbStartMin.Text != "" && cmbEndHour.Text != "" && cmbEndMin.Text != "")
			{
				int startHour = int.Parse(cmbStartHour.Text);
				int	endHour = int.Parse(cmbEndHour.Text);
				int startMin	= int.Parse(cmbStartMin.Text);
				int	endMin	= int.Parse(cmbEndMin.Text);

				if(startHour < endHour)
				{
					return true;
				}
				else
				{
					if(startHour.Equals(endHour))
					{
						if(startMin < endMin)
						{
							return true;
						}
					}
				}
			}
			return false;
		}

		//This method is called when each search thread ends.
		private void OnSearchThreadEnd(string pstrThreadName, DateTime[][] pdtSrhRecords)
		{
			// Serializes result merging from both threads so the combo and the two lists grow in
			// the same order and the counter is not lost.
			lock(this)
			{
                populateCmbSearcRes(pdtSrhRecords);

				int tNum = int.Parse(System.Threading.Thread.CurrentThread.Name);
				
				miThreadsCompleted++;

				// Only the last thread to finish reports completion and selects the first result,
				// which starts its playback.
				if(miThreadsCompleted.Equals(miThreadCount))
				{//search is complete
					setSearchStatusText("Search Complete");
					System.Windows.Forms.MessageBox.Show("Search Complete", "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    if (cmbSearchRes.Items.Count > 0)
                    {
                        cmbSearchRes.SelectedIndex = 0;
                    }
				}
			}
		}

		//If qSearch is null, the stopSearchAndFormat need not be called, since, the search has not been initiated.
		private void searchForMotion()
		{
			// Runs on a search thread; a null searcher list means the search was already stopped
			// and there is nothing to run.
			try
			{
				if(malQSearch != null)
				{
					// The thread name set in btnSearch_Click is the index into malQSearch and the
					// slice number.
					int	tNum			= int.Parse(System.Threading.Thread.CurrentThread.Name);
					QuickSearch qs		= (QuickSearch)malQSearch[tNum];
					
					int numPixels		= 3;			//Bytes to skip
					
					TimeSpan diff		= mdtEndTime.Subtract(mdtStartTime);
					Int64 timeInTicks	= diff.Ticks;
					// Example: 10:00 to 10:30 with 2 threads gives 15 minutes each, so thread 0
					// covers 10:00 to 10:15 and thread 1 covers 10:15 to 10:30; with 1 thread the
					// whole range is one slice.
					Int64 interval		= timeInTicks / (miThreadCount);
					TimeSpan diff2		= new TimeSpan(interval);
					
					//Add time to the start time
					DateTime startTime = mdtStartTime.Add(new TimeSpan(interval * tNum));
					DateTime endTime = startTime.Add(diff2);

					// The offset is passed before searchVideo so the searcher can shift its times
					// to the recorder's clock.
					qs.setVZTimeOffset(mlVZTimeOffset, mbAddVZOffset);

					DateTime[][] srhRecords = qs.searchVideo(startTime.Year, startTime.Month, startTime.Day, startTime.Hour, 
						startTime.Minute, startTime.Second,endTime.Year, endTime.Month, endTime.Day, endTime.Hour, endTime.Minute, 
						endTime.Second, numPixels);
                
					// Merges this slice's intervals and counts the thread as done.
					OnSearchThreadEnd(System.Threading.Thread.CurrentThread.Name, srhRecords);
				}
			}
            catch (ThreadAbortException)
			{//aborting when the stop button is clicked - no need to log this exception.
				// Abort from stopSearchThread lands here; only the status text is updated.
				setSearchStatusText("Search Stopped");
			}
			catch (Exception ex)
			{
				logError("searchForMotion", ex);
				setSearchStatusText("Search Stopped");
			}
			this.Cursor = Cursors.Default;
		}

		private void setCamNameText(string pstrStatus)
		{
			panelCamName.Text = pstrStatus;
		}
		/// <summary>
		/// Writes the same text to both status bars, since only one panel is visible at a time, and
		/// to the tooltip of the left one.
		/// </summary>
		private void setSearchStatusText(string pstrStatus)
		{
			panelSearchStatus.Text = pstrStatus;
            panelSearchStatus1.Text = pstrStatus;
            panelSearchStatus1.ToolTipText = pstrStatus;
		}
		/// <summary>
		/// Aborts the threads first, then asks each searcher for the intervals found so far and
		/// lists them.
		/// </summary>
		private void btnStop_Click(object sender, System.EventArgs e)
		{
			stopSearchThread(); //This will stop searches that were in progress	
			this.Cursor = Cursors.Default;

            //When you stop a search, this code will fetch the search results and populate the combo box, and then stop the other search that is running.
            if (malQSearch != null)
            {
                foreach (QuickSearch searcher in malQSearch)
                {
                    DateTime[][] srhRecords = searcher.stopSearchAndFormat();
                    populateCmbSearcRes(srhRecords);
                }
                // Clearing the list stops any thread that has not yet read it from starting its
                // search.
                malQSearch = null;
            }
		}
        /// <summary>
        /// Each non-null record adds one combo item and one entry to each time list at the same
        /// index, e.g. [09:00, 09:02] becomes "09:00 to 09:02"; a null record is skipped so the
        /// three stay aligned.
        /// </summary>
        private void populateCmbSearcRes(DateTime[][] srhRecords)
        {
            if (srhRecords != null)
            {
                for (int i = 0; i < srhRecords.Length; i++)
                {
                    if (srhRecords[i] != null)
                    {
                        cmbSearchRes.Items.Add(srhRecords[i][0].ToString() + " to " + srhRecords[i][1].ToString());
                        malSearchStartTime.Add(srhRecords[i][0]);
                        malSearchEndTime.Add(srhRecords[i][1]);
                    }
                }
                // The combo is enabled for any non-null result array, even one with no usable
                // records.
                cmbSearchRes.Enabled = true;
            }
        }

		/// <summary>
		/// Aborts each live search thread and waits up to five seconds for it; the abort surfaces
		/// as a ThreadAbortException in searchForMotion.
		/// </summary>
		private void stopSearchThread()
		{
			try
			{
				for(int i = 0; i < miThreadCount; i++)
				{
					// The array is null until the first search, so the null checks let Stop and a
					// new search run before any thread exists.
					if(mtSearchThread != null && mtSearchThread[i] != null)
					{
						if(mtSearchThread[i].IsAlive)
						{
							mtSearchThread[i].Abort();
							mtSearchThread[i].Join(TIMEOUT5SEC);
						}
					}
				}
			}
			catch (Exception exec)
			{
				logError("stopSearchThread", exec);
			}
		}
		#endregion

		#region Control Handlers
		/// <summary>
		/// Only affects the next search; the running one keeps the arrays it was started with.
		/// </summary>
		private void chkThreaded_CheckedChanged(object sender, System.EventArgs e)
		{
			if(chkThreaded.Checked.Equals(true))
			{
				miThreadCount = 2;
			}
			else
			{
				miThreadCount = 1;
			}
		}
		/// <summary>
		/// Plays the chosen interval: the index maps into the two time lists filled alongside the
		/// combo items.
		/// </summary>
		private void cmbSearchRes_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				int selectedIndex = cmbSearchRes.SelectedIndex;
				// Clearing the combo can set the index to -1, which has no matching time entry.
				if (selectedIndex < 0)
				{
					return;
				}
				DateTime selectedStartTime = (DateTime)malSearchStartTime[selectedIndex];
				DateTime selectedEndTime = (DateTime)malSearchEndTime[selectedIndex];

                // The playback control is re-initialised each time so it starts clean for the new
                // interval.
                mivibexStrPlayback1.init(mstrZerverIP, miCamIndex, mstrCameraName, mstrCameraBrand, mstrUserName,
                    mstrPassword, false, mbUseIpp, mbMegaPixelCamera, miFishEyeCam, true);
                mivibexStrPlayback1.setEndTime(selectedEndTime);
                mivibexStrPlayback1.showButtons(true, true, false, false, true, false, true);
                mivibexStrPlayback1.showVideo(selectedStartTime.Year, selectedStartTime.Month, selectedStartTime.Day,
                                                selectedStartTime.Hour, selectedStartTime.Minute, selectedStartTime.Second);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}
		}
		/// <summary>
		/// Reloads the grid image from the chosen start date and time rather than the live view.
		/// </summary>
		private void btnGetSnapshot_Click(object sender, System.EventArgs e)
		{
            if (!(String.IsNullOrEmpty(mstrZerverIP)))
            {//Proceed only if previously initialized
                setImageInGrid(false);
            }
		}
		#endregion

		#region Methods to place image in grid control
		/// <summary>
		/// Sets the grid background: with true it tries the live snapshot first; otherwise, or if
		/// that returns nothing, it fetches one at the start date and time; any failure or error
		/// shows the placeholder.
		/// </summary>
		private void setImageInGrid(bool pbGetCurrentImage)
		{
			try
			{
				Image snapShotImg = null;
				this.Cursor = Cursors.WaitCursor;

				if(pbGetCurrentImage.Equals(true))
				{
					snapShotImg = this.mobjVZCgi.getCurrentSnapshot(this.miCamIndex);
				}
				
                if (snapShotImg != null)
                {

                    // Scales the snapshot to the medium size so it matches the grid's default 321
                    // by 241 area.
                    Bitmap img = new Bitmap(snapShotImg, miMedResWidth, miMedResHeight);
                    gridSelect.BackgroundImage = img;

                }
                else
                {
                    // Without both start combos set no time can be built and the background is
                    // left as it was.
                    if (cmbStartHour.Text != "" && cmbStartMin.Text != "")
                    {
                        DateTime snapshotTime = new System.DateTime(this.dtPickDate.Value.Year,
                            this.dtPickDate.Value.Month,
                            this.dtPickDate.Value.Day,
                            System.Int32.Parse(this.cmbStartHour.Text),
                            System.Int32.Parse(this.cmbStartMin.Text),
                            0);

                        // Only a positive offset is applied. Example: an offset of 36000000000
                        // ticks (one hour) with add set turns a 10:00 request into 11:00; with add
                        // cleared it would be 09:00.
                        if (mlVZTimeOffset > 0)
                        {
                            snapshotTime = snapshotTime.AddTicks(mlVZTimeOffset * (mbAddVZOffset ? 1 : -1));
                        }

                        snapShotImg = this.mobjVZCgi.getSnapshot(this.miCamIndex, snapshotTime);
                        
                        if (snapShotImg != null)
                        {
                            Bitmap img = new Bitmap(snapShotImg, miMedResWidth, miMedResHeight);
                            
                            gridSelect.BackgroundImage = img;
                        }
                        else
                        {
                            gridSelect.BackgroundImage = picGridImg.Image;
                        }
                    }
                }
				this.Cursor = Cursors.Default;
			}
			catch
			{
				// Any error resets the cursor and shows the placeholder image, so the grid is
				// never left without a background.
				this.Cursor = Cursors.Default;
				this.gridSelect.BackgroundImage = picGridImg.Image;
			}
			
		}


		#region	 Key Press Event Handlers
		/// <summary>
		/// All four numeric boxes share the same filter, so only digits and backspace reach the
		/// text.
		/// </summary>
		private void txtResWidth_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = handleKeyPressInteger(e.KeyChar);
		}

		private void txtResHeight_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = handleKeyPressInteger(e.KeyChar);
		}

		private void txtGridSizeX_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = handleKeyPressInteger(e.KeyChar);
		}

		private void txtGridSizeY_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = handleKeyPressInteger(e.KeyChar);
		}
		/// <summary>
		/// Returns true to swallow the key: 'a' gives true, '5' gives false, backspace gives false.
		/// </summary>
		public static bool handleKeyPressInteger(char psChar)
		{
			if(psChar < '0' || psChar > '9')
			{
				if(psChar != 8)
				{//8 is for backspace - allow backspace
					return true;
				}
			}
			return false;
		}
		#endregion
		#endregion

		#region Control event handlers

		/// <summary>
		/// Forwards the drop to the host's handler; with no subscriber the drop is ignored.
		/// </summary>
		private void gridSelect_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(GridControlDragDrop != null)
				GridControlDragDrop(sender, e);
		}
		
		/// <summary>
		/// Shows one panel at a time and resizes the control to that panel's width, 400 for
		/// parameters or 430 for results.
		/// </summary>
		public void showLeftPanel(bool bShow)
		{
			if(bShow.Equals(true))
			{
				this.Width = LEFTWIDTH;
				this.panelLeft.Visible = true;
				this.panelVideo.Visible = false;
			}
			else
			{
				this.Width = RIGHTWIDTH;
				this.panelLeft.Visible = false;
				this.panelVideo.Visible = true;
			}
		}

		private void btnHideLeft_Click(object sender, System.EventArgs e)
		{
			showLeftPanel(false);
		}

		private void btnHideFill_Click(object sender, System.EventArgs e)
		{
			showLeftPanel(true);
		}
		/// <summary>
		/// Accepts any drag over the grid as a move, so the DragDrop event can fire.
		/// </summary>
		private void gridSelect_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			e.Effect = DragDropEffects.Move;
		}
		/// <summary>
		/// Keeps the splitter and the transparent stop button in the host's background colour.
		/// </summary>
		private void AdvSearchCtrl_BackColorChanged(object sender, System.EventArgs e)
		{
			splitterLeftRight.BackColor = this.BackColor;
			btnStop.BackColor = this.BackColor;
        }
		#endregion

		#region Error Reporting methods
		/// <summary>
		/// Shows a warning box with the control's name as the caption.
		/// </summary>
		public void showError(string sMessage)
		{
			MessageBox.Show(sMessage,"AdvSearchCtrl", MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
		}

		/// <summary>
		/// Reports an exception in a message box with its message, stack trace and source,
		/// captioned with the calling method.
		/// </summary>
		public void logError(string strFunName,Exception ex)
		{
			MessageBox.Show(	ex.Message+"\n"+ex.StackTrace+"\n"+ex.Source,"AdvSearchCtrl: "+strFunName, 
				MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
		}
		#endregion

		/// <summary>
		/// When the playback thread reports its end, playback is stopped so the control returns to
		/// idle.
		/// </summary>
		private void mivibexStrPlayback1_PbThread_End()
		{
			mivibexStrPlayback1.stopPlayback();
		}
		#endregion

		#region Public methods for DLL functions

		/// <summary>
		/// Native import; BmpSize is passed by reference so the native side can write it back.
		/// </summary>
		[DllImport("TridentImgAccl.dll")]
		public static extern int JpegToBitmap(IntPtr ipJpegPtr, Int32 ipJpegBufferSize, System.IntPtr ipBitmapPtr, ref Int32 BmpSize, System.Int32 destWidth, System.Int32 destHeight);
	
        /// <summary>
        /// Stores the offset for searches and timed snapshots and forwards it to the playback
        /// control; call it before a search so the searchers pick it up.
        /// </summary>
        [Description("setVZTimeOffset for the PlaybackControl")]
        public void setVZTimeOffset(long plOffsetInTicks)
        {
            this.mivibexStrPlayback1.setVZTimeOffset(plOffsetInTicks);
            mlVZTimeOffset = plOffsetInTicks;
        }
	
		#endregion

	}
}
