/*
 * A floating, always-on-top tool window whose only child is an openCameraCtrl that fills the
 * client area and plays one camera's live stream. The owning MapCreator supplies the theme,
 * protocol, frame rate and codec, and it receives both error reports and full-screen requests.
 * showCamera initializes the control and starts playback. Closing the window stops the video and
 * only hides the form, so the instance stays alive for later showCamera calls. Pressing the
 * control's full-screen button sends the control's current camera settings back to the parent.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZButton;


namespace CreateMapActivex
{
	/// <summary>
	/// Video Spot Window class.
	/// </summary>
	public class frmSpotWindow : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Viewer type codes, cast to short before they are passed to the control's setViewerType.
		/// </summary>
		private const int AXIS		= 0;
		private const int JAVA		= 1;
		private const int MIVIBEX	= 2;
		private const int PLAYBACK	= 3;
		/// <summary>
		/// Holds 0 to 3, matching the AXIS, JAVA, MIVIBEX and PLAYBACK constants above.
		/// </summary>
		private int iCurrVideoViewer = MIVIBEX;
		private const string LOCAL	= "LOCAL";
		private const string REMOTE	= "REMOTE";
		/// <summary>
		/// Server IP from the most recent showCamera call; it stays empty until the first call.
		/// </summary>
		private string VZIP = "";
		private openCamCtrl.openCameraCtrl openCamCtrl_Spot;
		/// <summary>
		/// The owning form, which supplies the theme, protocol, frame rate, codec and error
		/// reporting.
		/// </summary>
		internal MapCreator parentFrm;

		#region Constructor/destructor

		/// <summary>
		/// A Constructor.
		/// </summary>
		public frmSpotWindow(MapCreator parent)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// The parent must be assigned before setTheme runs, because setTheme reads the
			// parent's theme and panel.
			this.parentFrm = parent;
			this.setTheme();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.openCamCtrl_Spot = new openCamCtrl.openCameraCtrl();
			this.SuspendLayout();
			// 
			// openCamCtrl_Spot
			// 
			this.openCamCtrl_Spot.ALERT_AUDIO_FILE = null;
			this.openCamCtrl_Spot.ALERT_IMAGE = null;
			this.openCamCtrl_Spot.AllowDrop = true;
			this.openCamCtrl_Spot.BackColor = System.Drawing.Color.Gray;
			this.openCamCtrl_Spot.BORDER_COLOR = System.Drawing.Color.Empty;
			this.openCamCtrl_Spot.BORDER_VISIBLE = false;
			this.openCamCtrl_Spot.CAM_BRAND = null;
			this.openCamCtrl_Spot.CAM_CATEGORY = null;
			this.openCamCtrl_Spot.CAM_FPS = ((System.Int16)(0));
			this.openCamCtrl_Spot.CAM_INDEX = null;
			this.openCamCtrl_Spot.CAM_LOCAL_REC_STATUS = null;
			this.openCamCtrl_Spot.CAM_MODEL_NAME = null;
			this.openCamCtrl_Spot.CAM_NAME = null;
			this.openCamCtrl_Spot.CAM_PTZ_TYPE = ((PelneMex.CommonLib.EPtzType)(0));
			this.openCamCtrl_Spot.CAM_REC_STATUS = null;
			this.openCamCtrl_Spot.CAM_URL = null;
			this.openCamCtrl_Spot.Dock = System.Windows.Forms.DockStyle.Fill;
			this.openCamCtrl_Spot.FISHEYECAM = 0;
			this.openCamCtrl_Spot.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.openCamCtrl_Spot.Location = new System.Drawing.Point(0, 0);
			this.openCamCtrl_Spot.MEGAPIXEL_CAMERA = false;
			this.openCamCtrl_Spot.Name = "openCamCtrl_Spot";
			this.openCamCtrl_Spot.PLAYBK_STARTTIME = new System.DateTime(2007, 1, 12, 11, 1, 34, 837);
			this.openCamCtrl_Spot.Size = new System.Drawing.Size(280, 190);
			this.openCamCtrl_Spot.STATUSBAR_TXT = "";
			this.openCamCtrl_Spot.TabIndex = 1;
			this.openCamCtrl_Spot.THEME = ((System.Int16)(0));
			this.openCamCtrl_Spot.USE_DISPOSE = false;
			this.openCamCtrl_Spot.USE_IPP = false;
			this.openCamCtrl_Spot.USER_NAME = null;
			this.openCamCtrl_Spot.USER_PASSWD = null;
			this.openCamCtrl_Spot.NVR_IPADDR = "";
			this.openCamCtrl_Spot.NVR_NAME = null;
			this.openCamCtrl_Spot.ButtonMouseDown += new openCamCtrl.openCameraCtrl.ButtonMouseDownEventHandler(this.openCamCtrl_Spot_Button_MouseDown);
			// 
			// frmSpotWindow
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(280, 190);
			this.Controls.Add(this.openCamCtrl_Spot);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.Name = "frmSpotWindow";
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "Spot ";
			this.TopMost = true;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmSpotWindow_Closing);
			this.ResumeLayout(false);

		}
		#endregion

		#region Properties, Events, Methods

		/// <summary>
		/// Return/Set Current Video Viewer  (0: Axis, 1: Java, 2: MiviBex, 3: Playback)
		/// </summary>
		[
		Category("Custom"),
		Description("Current Video Viewer"),
		DefaultValue(MIVIBEX)
		]
		internal int CurrVideoViewer
		{
			get { return this.iCurrVideoViewer; }
			set 
			{ 
				this.iCurrVideoViewer = value;
				// The setter pushes the new value to the control at once, so the viewer changes
				// without a restart.
				this.openCamCtrl_Spot.setViewerType( (short)this.iCurrVideoViewer);
			}
		}

		internal void setTheme()
		{
			// Each handled theme copies its enum value into THEME. Only None borrows the parent
			// panel's background image, while Charcoal and BrushedMetal clear it. Any other theme
			// value leaves the control untouched.
			switch( parentFrm.enumTheme)
			{
				case ZButton.ZButton.ThemeColor.Charcoal:
					this.openCamCtrl_Spot.BackgroundImage			= null;
					this.openCamCtrl_Spot.THEME						= (short)parentFrm.enumTheme;
					break;
				case ZButton.ZButton.ThemeColor.BrushedMetal:
					this.openCamCtrl_Spot.BackgroundImage			= null;
					this.openCamCtrl_Spot.THEME						= (short)parentFrm.enumTheme;
					break;
				case ZButton.ZButton.ThemeColor.None:
					this.openCamCtrl_Spot.BackgroundImage			= parentFrm.panel1.BackgroundImage;

					this.openCamCtrl_Spot.THEME						= (short)parentFrm.enumTheme;
					break;
			}	
		}


		internal void showCamera(string psServerIP, int piCamIndex, string psCameraName, string psCameraBrand, string psServerName
			, string pstrUsrName	
			, string pstrPwd
			, bool bRemote
			, bool pbPTZ
			, bool pbUseIpp
			, bool pbMegaPixelCamera
			, int piFishEyeCam
			)
		{
			

			try
			{
				VZIP = psServerIP;
				string sCamIndex = piCamIndex.ToString();
				
				this.Text = psCameraName;

				openCamCtrl_Spot.init(
					this.parentFrm.strPROTOCOL.Equals("https://") ? true : false
					,pstrUsrName								//string psUserName
					,pstrPwd																//string psPassword
					,VZIP																	//string psServerIP
					,sCamIndex
					,psCameraName
					,psCameraBrand
					,psServerName													//string psServerName
					,""																		//string psNVRIPAddress
					,(int)this.parentFrm.VideoFrameRate
					,pbPTZ ? PelneMex.CommonLib.EPtzType.Optical : PelneMex.CommonLib.EPtzType.None	//int piPTZType
					,pbUseIpp												//bool pbUseIpp 
					,pbMegaPixelCamera												//bool pbMegaPixCam 
					,piFishEyeCam												//int piFishEyeCam 
					,this.parentFrm.CurrCodec	//CommonLib.ECodecType peCodecType
					,PelneMex.CommonLib.PlayerMode.Live
					);
				// The viewer type is forced to MIVIBEX after every init, so any value set earlier
				// through CurrVideoViewer is overridden when a camera is shown.
				this.openCamCtrl_Spot.setViewerType( (short)MIVIBEX);
				// The buttons are configured after init and before playVideo, so the toolbar is
				// set when the stream starts.
				this.openCamCtrl_Spot.showButtons(true, true, false, true, false, false, false, false, true);

				this.openCamCtrl_Spot.playVideo();
			}
			catch( System.Threading.ThreadAbortException )
			{
			}
			catch(Exception ex)
			{
				// Failures are reported through the parent under the tag "showAlert" instead of
				// being rethrown to the caller.
				this.parentFrm.showError("showAlert",ex);
			}
		}

		internal void stopLiveVideo()
		{
			try
			{
				this.openCamCtrl_Spot.stopVideo();
			}
			catch(Exception ex)
			{
				this.parentFrm.showError("showAlert",ex);
			}

		}
		#endregion

		private void frmSpotWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				// Setting Cancel to true stops the close, so the form is hidden instead of
				// disposed. Stopping the video first means a hidden window does not keep
				// streaming.
				this.stopLiveVideo();
				this.Visible = false;
				e.Cancel = true;
			}
			catch(Exception ex)
			{
				this.parentFrm.showError("frmMonitorView_Closing",ex);				
			}
		}
		private void openCamCtrl_Spot_Button_MouseDown(object Sender, PelneMex.CommonLib.BtnType CurrBtn, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				// Only the FullScreen button is handled; all other button presses are ignored.
				if( CurrBtn.Equals(PelneMex.CommonLib.BtnType.FullScreen ) )
				{
					// CAM_INDEX is parsed back into an int, so a non-numeric value throws and is
					// reported through showError. The remote argument is always passed as true,
					// and an Optical PTZ type maps back to true.
					this.parentFrm.OnSpotWindowFullScreen_Clicked(
						this.openCamCtrl_Spot.NVR_IPADDR
						, Int32.Parse(this.openCamCtrl_Spot.CAM_INDEX)
						, this.openCamCtrl_Spot.CAM_NAME
						, this.openCamCtrl_Spot.CAM_BRAND
						, this.openCamCtrl_Spot.NVR_NAME
						, this.openCamCtrl_Spot.USER_NAME
						, this.openCamCtrl_Spot.USER_PASSWD
						, true
						, this.openCamCtrl_Spot.CAM_PTZ_TYPE == PelneMex.CommonLib.EPtzType.Optical ? true : false
						, this.openCamCtrl_Spot.USE_IPP
						, this.openCamCtrl_Spot.MEGAPIXEL_CAMERA
						, this.openCamCtrl_Spot.FISHEYECAM
						);
					
				}
			}
			catch(Exception ex)
			{
				this.parentFrm.showError("frmMonitorView_Closing",ex);				
			}
		}
	}
}
