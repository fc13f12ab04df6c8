using System;
using System.IO;
using System.Net;
using System.Xml;
using System.Collections;
using System.Windows.Forms;
using System.Xml.Schema;
using System.ComponentModel;
using System.Runtime.CompilerServices;

using com.mivibex.TXVZCommunication;
using LorlaTra.CamData;
using SELRABEX.Interfaces;
using JaldeVan;

namespace PelneMex
{
    /// <summary>
    /// Class for PTZ Controller
    /// </summary>
    public class VEPTZController : SELRABEX.Interfaces.IPTZController
    {
		#region variable declaration
        //constants
        private const int RESPTIMEOUT = 3000;        
        private const string HTTP = "http://";
        private const string HTTPS = "https://";

        private const int ZERVERIP = 0;
        private const int CAMINDEX = 1;
        private const int USERNAME = 2;
        private const int PASSWORD = 3;

        private const int TOTAL_SUPPORTED_PRESETS = 10;        
        private const string VZ_CGI_DIR = "/vz-cgi/";
        private const string CONTENT_LENGTH_HEADER_PREFIX = "Content-Length: ";
		private const short NEEDRESPONSE = 1;
		private const int IMGBYTESTOREAD = 225;
        private const int NO_FISHEYE = 0;

        private const string GETCAM_CAMIDCHAR = "-";
        private const string AXIS = "axis";
        private const string VIDEOEDGE = "videoedge";

        private const int FISHEYE_FLOOR_PAN = -360;
        private const int FISHEYE_CEIL_PAN = 360;
        private const int FISHEYE_FLOOR_TILT = -118;
        private const int FISHEYE_CEIL_TILT = 118;

        private const int HORIZ_FISHEYE = 1;
        private const int DOME_FISHEYE = 2;
        private const float DEF_FISHEYE_PAN = 0.0f;
        private const float DEF_HORIZ_FISHEYE_TILT = 0.0f;
        private const float DEF_DOME_FISHEYE_TILT = -60.0f;
        private const float DEF_FISHEYE_ZOOM = 0.5f;
        private const int ICON_NOFISHEYE = 12;
        private const int ICON_HORIZ_FISHEYE = 13;
        private const int ICON_DOME_FISHEYE = 14;
        private const int THUMBNAIL_SIZE_RATIO = 5; //thumbnail size ratio, default 1/5

        //variables
        internal static string ModuleName = "PTZController";
        public delegate void DigitalPTZChangedHandler(DigitalPreset PTZVal);
        public event DigitalPTZChangedHandler DigitalPTZChanged;

        //XML Strings 
        internal const string XPATHDIGPRESETS = "/DigitalPresets";
        internal const string XPATHZERVER = "/DigitalPresets/zerver";
        internal const string XPATHCAMERA = "/DigitalPresets/zerver/camera";
        internal const string XPATHPRESET = "/DigitalPresets/zerver/camera/preset";

        internal const string XMLDIGITALPRESETS = "DigitalPresets";
        internal const string XMLZERVER = "zerver";
        internal const string XMLCAMERA = "camera";
        internal const string XMLATTRNAME = "name";
        internal const string XMLCAMINDEX = "camIndex";
        internal const string XMLPRESET = "preset";
        internal const string XMLDZOOMVALUE = "dzoomValue";
        internal const string XMLZOOMRECTTLX = "zoomRectTLX";
        internal const string XMLZOOMRECTTLY = "zoomRectTLY";
        internal const string XMLZOOMRECTWIDTH = "zoomRectWidth";
        internal const string XMLZOOMRECTHEIGHT = "zoomRectHeight";
        internal const string XMLCONTRLWIDTH = "ctrlWidth";
        internal const string XMLCONTROLHEIGHT = "ctrlHeight";
        internal const string XMLTHUMBNAILMARKTLX = "thumbnailMarkTLX";
        internal const string XMLTHUMBNAILMARKTLY = "thumbnailMarkTLY";
        internal const string XMLTHUMBNAILMARKBRX = "thumbnailMarkBRX";
        internal const string XMLTHUMBNAILMARKBRY = "thumbnailMarkBRY";
        internal const string XMLFISHEYEMODE = "fishEyeMode";
        internal const string XMLFISHEYEPAN = "fishEyePan";
        internal const string XMLFISHEYETILT = "fishEyeTilt";
        internal const string XMLFISHEYEZOOM = "fishEyeZoom";


		SELRABEX.Interfaces.VOID nothing = new SELRABEX.Interfaces.VOID();
        //private variable to store camera information
        string mstrCamName, mstrUserName, mstrPassword;
        string mstrNVRIp = "";
        int miCamIndex = -1;
        CommonLib.EPtzType mPTZType = CommonLib.EPtzType.None;
        JaldeVan.VZCGIControl mObjCgiCtrl = null;
        CameraInfo mobjCamInfo = null;
        bool mbIsCamMoving = false;
        string msProtocolPrefix = CommonLib.ProtocolPrefix;
        string CameraBrand = "";
        int ThumNailWidth = -1, ThumNailHeight = -1;
        CommonLib.VideoCodec CurrVideoCodec = 0;
        int miDefaultAxisMoveSpeed = 25;
        string CurrMoveDir = "";
        bool bXMLisValid = false;
        DigitalPreset CurrDigPreset = null;
		bool pbEncrypted = false;
		#endregion

		public VEPTZController() {CurrDigPreset = new DigitalPreset();}

		public string GetLastPTZError() {return "";}


        /// <summary>
        /// Attempts to connect to ptz camera
        /// </summary>
        /// <param name="NVRIP">IP address of the NVR to which the PTZ controllable camera is connected</param>
        /// <param name="CamIndex">camera index (0-31) ,-1 if error occured</param>
        /// <param name="Brand">Brand of the camera</param>
        /// <param name="UserName">username string for VideoEdge authentication</param>
        /// <param name="Password">password string for VideoEdge authentication</param>        
        public void ConnectPTZ(
			string NVRIP, int CamIndex, 
			string Brand, CommonLib.EPtzType PTZType,
			string UserName,
			string Password,
			CommonLib.VideoCodec Codec, DigitalPreset DigPreset, bool pbEncrypted
			)
        {
            mstrNVRIp = NVRIP;
            miCamIndex = CamIndex;
            mstrUserName = UserName;
            mstrPassword = Password;
            mPTZType = PTZType;
            CameraBrand = Brand;

			// A new CGI controller is created on every connect and takes the same credentials and protocol.
			mObjCgiCtrl = new JaldeVan.VZCGIControl(mstrNVRIp);
			mObjCgiCtrl.USERNAME = mstrUserName;
			mObjCgiCtrl.PASSWORD = mstrPassword;
			mObjCgiCtrl.ENCRYPTED = pbEncrypted;

            CurrVideoCodec = Codec;
			this.Encrypted = pbEncrypted;

			// A digital preset is used only for the digital PTZ type; for other types the preset
			// created in the constructor stays.
			if(PTZType.Equals(CommonLib.EPtzType.Digital))
			{
				CurrDigPreset = DigPreset;
				// The thumbnail is one fifth of the control. Example: a 640x480 control gives
				// 128x96. The width is cast to int before the division.
				ThumNailWidth = (int)CurrDigPreset.mfCtrlWidth/THUMBNAIL_SIZE_RATIO;
				ThumNailHeight = (int)CurrDigPreset.mfCtrlHeight/THUMBNAIL_SIZE_RATIO;
			}
        }

        /// <summary>
        /// Disconnects PTZ
        /// </summary>
        public void DisconnectPTZ()
        {
            // Clearing these fields makes IsPTZConnected false, so Move and StopAll do nothing
            // afterwards. The CGI controller is kept.
            mstrNVRIp = "";
            miCamIndex = -1;
            mstrUserName = "";
            mstrPassword = "";
            mobjCamInfo= null;
        }

		/// <summary>
		/// Gets or sets type of communication, encrypted or non-encrypted
		/// </summary>
		[Description("Gets or sets type of communication")]
		[Category("Functionality")]
		public bool Encrypted
		{
			get
			{
				return this.pbEncrypted;
			}
			set
			{
				this.pbEncrypted = value;

				// The protocol prefix follows this flag, and the CGI URL builders read it.
				if(value.Equals(true))
				{
					this.msProtocolPrefix = VEPTZController.HTTPS;
				}
				else
				{
					this.msProtocolPrefix = VEPTZController.HTTP;
				}
			}
		}

        /// <summary>
        /// returns PTZ camera name
        /// </summary>
        /// <returns></returns>
        public string CurrentPTZCamera()
        {
            if (mobjCamInfo != null)
            {
                return mobjCamInfo.getCameraName();
            }
            return null;
        }

		/// <summary>
		/// Sets the current digital preset to the instance variable
		/// </summary>
		/// <param name="DigPreset"></param>
		public void setDigitalPreset(DigitalPreset DigPreset)
		{
			// For non-digital types the supplied preset is ignored.
			if(mPTZType.Equals(CommonLib.EPtzType.Digital))
			{
				CurrDigPreset = DigPreset;
				ThumNailWidth = (int)CurrDigPreset.mfCtrlWidth / THUMBNAIL_SIZE_RATIO;
				ThumNailHeight = (int)CurrDigPreset.mfCtrlHeight / THUMBNAIL_SIZE_RATIO;
			}
		}

        /// <summary>
        /// checks connectivity
        /// </summary>
        /// <returns></returns>
        public bool IsPTZConnected()
        {
			// All four fields must be set. Non-short-circuit & evaluates every comparison, which
			// has no side effects here.
			if(mstrNVRIp != "" & miCamIndex > -1 & mstrUserName != "" & mstrPassword != "")
            {
                return true;
            }
            return false;
        }

		// Sets the direction of camera movement
        CommonLib.PtzCmd CurrPTZcmd;
        /// <summary>
        /// sets the PTZ command to be executed by DoPtzOperation
        /// </summary>
        public void setPtzCmd(CommonLib.PtzCmd ptzDirEnum)
        {
            CurrPTZcmd = ptzDirEnum;
        }

        public void DoPtzOperation()
        {
			bool isDigiPTZCalled = false;
            switch (CurrPTZcmd)
            {
				case CommonLib.PtzCmd.MoveLeft:
					// The software zoom and pan apply only to a digital PTZ on an MJPEG stream. A
					// digital PTZ on any other codec ignores these commands.
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						// The left-edge midpoint is passed as the target, so the view pans left by
						// half the visible width.
						doDigitalPTZ(0, (int)(CurrDigPreset.mfCtrlHeight / 2));
						isDigiPTZCalled = true;
					}
					else if (CommonLib.EPtzType.Optical == mPTZType)
					{
						moveCamera((short)miCamIndex, "", "LEFT");
					}
					break;

				case CommonLib.PtzCmd.MoveRight:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						doDigitalPTZ((int)CurrDigPreset.mfCtrlWidth, (int)(CurrDigPreset.mfCtrlHeight / 2));
						isDigiPTZCalled = true;
					}
					else if (CommonLib.EPtzType.Optical == mPTZType)
					{
						moveCamera((short)miCamIndex, "", "RIGHT");
					}
					break;

				case CommonLib.PtzCmd.MoveUp:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						doDigitalPTZ((int)(CurrDigPreset.mfCtrlWidth / 2), 0);
						isDigiPTZCalled = true;
					}
					else if(CommonLib.EPtzType.Optical == mPTZType)
					{
						moveCamera((short)miCamIndex, "", "UP");
					}
					break;

				case CommonLib.PtzCmd.MoveDown:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						doDigitalPTZ((int)(CurrDigPreset.mfCtrlWidth / 2), (int)(CurrDigPreset.mfCtrlHeight));
						isDigiPTZCalled = true;
					}
					else if(CommonLib.EPtzType.Optical == mPTZType)
					{
						moveCamera((short)miCamIndex, "", "DOWN");
					}
					break;

				case CommonLib.PtzCmd.ZoomIn:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						increaseDZoom(5);
						isDigiPTZCalled = true;
					}
					else if (CommonLib.EPtzType.Optical == mPTZType)
					{
						moveCamera((short)miCamIndex, "ZIN", "");
					}
					break;

				case CommonLib.PtzCmd.ZoomOut:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						if (Control.ModifierKeys == Keys.Control)
						{
							// With Ctrl held, zoom-out subtracts the whole current zoom value,
							// which goes straight to the full view.
							increaseDZoom((int)-CurrDigPreset.mfDigPreDZoomValue);
						}
						else
						{
							increaseDZoom(-5);
						}
						isDigiPTZCalled = true;
					}
					else if (CommonLib.EPtzType.Optical == mPTZType)
					{
						if (Control.ModifierKeys == Keys.Control)
						{
							moveCamera((short)miCamIndex, "ZOUT", "");
						}
						else
						{
							moveCamera((short)miCamIndex, "ZOUT", "");
						}
					}
					break;

				case CommonLib.PtzCmd.ZoomOut100:
					if (CommonLib.EPtzType.Digital == mPTZType && CommonLib.VideoCodec.MJPEG == CurrVideoCodec)
					{
						// Reset subtracts the current zoom, so the sum is 0 and
						// setDigitalZoomValue restores the full view.
						increaseDZoom((int)-CurrDigPreset.mfDigPreDZoomValue);
						isDigiPTZCalled = true;
					}
					else if (CommonLib.EPtzType.Optical == mPTZType)
					{
						// ZOUT100 bypasses the AXIS/VideoEdge continuous-move path in moveCamera
						// and always goes through the CGI controller.
						moveCamera((short)miCamIndex, "ZOUT100", "");
					}
					break;

                case CommonLib.PtzCmd.StopMoving:
					StopAll();
					break;
			}

            // Listeners hear only about software changes. The same preset object is passed on, and
            // later calls keep changing that object.
            if (DigitalPTZChanged!=null && isDigiPTZCalled)
            {
                DigitalPTZChanged(CurrDigPreset);
            }
        }

		/// <summary>
        /// moves the video of the specified camera based on the currently available speed and direction
		/// </summary>
		/// <param name="piCamIndex">camera index to be moved</param>
		/// <param name="strZSense">zoom movement information</param>
		/// <param name="strZDir">camera direction infromation</param>
        private void moveCamera(short piCamIndex, string strZSense, string strZDir)
        {
            // While a continuous move is active, further move requests are dropped until StopAll
            // clears the flag.
            if(mbIsCamMoving.Equals(false))
            {
                // AXIS and VideoEdge cameras use start/stop continuous-move CGIs. Any other brand
                // is sent one moveCamera command through the CGI controller.
                if ((CameraBrand.Equals(AXIS) || CameraBrand.Equals(VIDEOEDGE)) && strZSense != "ZOUT100")
                {
                    if(strZDir.Length>0)
                    {
                        // The lower-case direction is kept so that stopAxisMove can send the same
                        // direction when stopping.
                        CurrMoveDir = strZDir.ToLower();
                        startAxisMove(piCamIndex, CurrMoveDir, -1);//speed -1 means - do not consider the 4th parameter (speed) of the CGI
                    }
                    else
                    {
                        // With no direction, the zoom sense, such as "zin", is used as the
                        // direction value.
                        CurrMoveDir = strZSense.ToLower();
                        startAxisMove(piCamIndex, CurrMoveDir, -1);//speed -1 means - do not consider the 4th parameter (speed) of the CGI
                    }
                    // The flag is set even if the HTTP request fails, so only StopAll clears it.
                    mbIsCamMoving = true;
                }
                else
                {
                    mObjCgiCtrl.moveCamera(piCamIndex, strZSense, strZDir);
                }
            }
        }

        /// <summary>
        /// moves the PTZ camera in the specified direction by the specified speed
        /// </summary>
        /// <param name="idir">direction index - UP, DOWN, LEFT, RIGHT ... etc</param>
        /// <param name="speed">speed of the PTZ camera</param>
        public void Move(int idir,long speed)
        {
			if(this.IsPTZConnected())
            {
                // idir is cast straight to the Direction enum, and the enum name in lower case
                // becomes the CGI direction. An undefined number is sent as its digits.
                SELRABEX.Interfaces.PTZConsts.Direction desiredDirection = (SELRABEX.Interfaces.PTZConsts.Direction)idir;
				CurrMoveDir = desiredDirection.ToString().ToLower();
				mbIsCamMoving = startAxisMove(miCamIndex, CurrMoveDir, (int)speed);
            }
        }

        /// <summary>
        /// stops all PTZ actions
        /// </summary>
        public SELRABEX.Interfaces.VOID StopAll()
		{ 
			// A stop is sent only for AXIS/VideoEdge cameras with a move in progress. For other
			// brands this does nothing.
			if(IsPTZConnected() && (CameraBrand.Equals(AXIS)||CameraBrand.Equals(VIDEOEDGE)) && mbIsCamMoving)
            {
                stopAxisMove((int)miCamIndex);
                mbIsCamMoving = false;
            }
			return nothing;
		}

		/// <summary>
		/// Go to the specified preset
		/// </summary>
		/// <param name="presetIndex">ID of preset to be used</param>
		public SELRABEX.Interfaces.VOID Preset(long presetIndex)
		{
			// Only indexes up to 10 are sent. Zero and negative values are not filtered here.
			if(presetIndex<=TOTAL_SUPPORTED_PRESETS) // If preset position is not above 10
			{
                mObjCgiCtrl.goToPreset(miCamIndex, (int)presetIndex);
			}
			return nothing;
		}

		/// <summary>
		/// Sets the specified preset
		/// </summary>
		/// <param name="number">ID of the preset to be set</param>
		public SELRABEX.Interfaces.VOID SetPreset(long number)
		{
			setPreset(miCamIndex, (int)number);
            return nothing; 
		}

		#region support methods

        /*This functions call the passed CGI and handles the HTTP request/response*/

        //calls the passed startAxisContinuousMove CGI 
        private bool startAxisMove(int piCamIndex, string strDir, int speed)
        {
			string strUrl = "";
            // A negative speed leaves out the speed parameter, and the camera uses its own
            // default.
            if (speed >= 0) //if speed is specified
            {
				strUrl = msProtocolPrefix + mstrNVRIp + VZ_CGI_DIR +  "startAxisContinuousMove?camIndex=" + piCamIndex + "&direction=" + strDir + "&speed=" + speed;
            }
            else
            {
                strUrl = msProtocolPrefix + mstrNVRIp + VZ_CGI_DIR +  "startAxisContinuousMove?camIndex=" + piCamIndex + "&direction=" + strDir;
            }

            return makeHttpRequest(strUrl);
        }

        //calls the stopAxisContinuousMove CGI
		/// <summary>
		/// call stopAxisContinuousMove CGI to stop moving the AXIS/VIDEOEDGE PTZ camera
		/// </summary>
		/// <param name="piCamIndex">index of camera</param>
		/// <returns>true, if operation successful, else returns false</returns>
		[Description("call stopAxisContinuousMove CGI to stop moving the AXIS/VIDEOEDGE PTZ camera")]
        private bool stopAxisMove(int piCamIndex)
        {
			// The direction is the one recorded by the last start, and it is empty before any
			// start.
			string strUrl = msProtocolPrefix + mstrNVRIp + VZ_CGI_DIR +  "stopAxisContinuousMove?camIndex=" + piCamIndex + "&direction=" + CurrMoveDir;
            return makeHttpRequest(strUrl);
        }

        /// <summary>
        /// call setPreset CGI to set specified preset for the PTZ camera
        /// </summary>
        /// <param name="piCamIndex">index of camera</param>
        /// <param name="piPresetIndex">index of the preset to be set</param>
        /// <returns>true, if operation successful, else returns false</returns>
		[Description("call setPreset CGI to set specified preset for the PTZ camera") ]
        private bool setPreset(int piCamIndex, int piPresetIndex)
        {
			string strUrl = msProtocolPrefix + mstrNVRIp + VZ_CGI_DIR + "setPreset?cameraIndex=" + piCamIndex + "&retPage=NONE&posnIndex=" + piPresetIndex;
            return makeHttpRequest(strUrl);
        }

        /// <summary>
        /// Creates a HTTP connection with the specified credentials and the supplied CGI string and checks the response status
        /// </summary>
        /// <param name="fullUrl">the complete CGI string to which HTTP request has to be made to</param>
        /// <returns>true, if the request succeeded, else false</returns>
        protected bool makeHttpRequest(string fullUrl)
        {
            HttpWebRequest HTTP_Obj = null;
            HttpWebResponse HTTPResponse = null;

            try
            {
                // Redirects are followed and credentials are pre-sent, because the NVR CGIs
                // require authentication.
                HTTP_Obj = (HttpWebRequest)WebRequest.Create(fullUrl);
                HTTP_Obj.AllowAutoRedirect = true;
                HTTP_Obj.PreAuthenticate = true;
                // Empty credentials are reported and no request is made. A null value passes this
                // check.
                if (mstrUserName == "" | mstrPassword == "")
                {
                    CommonLib.showError(ModuleName+"-makeHttpRequest", "Username/Password unspecified");
                    return false;
                }
                NetworkCredential CamCreds = new NetworkCredential(mstrUserName, mstrPassword);
                HTTP_Obj.Credentials = CamCreds;
                // The request times out after 3 seconds, and the WebException that follows becomes
                // false.
                HTTP_Obj.Timeout = RESPTIMEOUT;

                try
                {
                    //retrieve received response from the web server
                    HTTPResponse = (HttpWebResponse)HTTP_Obj.GetResponse();
                    
                    // Redirect statuses count as success as well as 200. Any other status that is
                    // not an error returns false.
                    switch (HTTPResponse.StatusCode)
                    {
                        case System.Net.HttpStatusCode.OK:
                        case System.Net.HttpStatusCode.MovedPermanently:
                        case System.Net.HttpStatusCode.Found:
                            {
                                return true;
                            }
                        default:
                            {
                                return false;
                            }
                    }
                }
				catch(WebException) {return false;}

            }
            catch(Exception e) { CommonLib.logError(ModuleName,"makeHTTPREQUEST", e);return false;}
            finally
            {
                // Abort and Close in finally release the connection on every path, including the
                // early returns.
                if (HTTP_Obj != null)
                {
                    HTTP_Obj.Abort();
                }
                if (HTTPResponse != null)
                    HTTPResponse.Close();
                HTTP_Obj = null;
                HTTPResponse = null;
            }
        }

        #region digital pTZ support methods
        /// <summary>
        /// Handles the digital PTZ function
        /// </summary>
        /// <param name="X"></param>        
        /// <param name="Y"></param>
        private void doDigitalPTZ(int X, int Y)
        {
            //get centre point of the actual _zoomRect in smaller space
            float centerpointX = CurrDigPreset.mfDigPreZoomRectTLX + CurrDigPreset.mfDigPreZoomRectWidth / 2;
            float centerpointY = CurrDigPreset.mfDigPreZoomRectTLY + CurrDigPreset.mfDigPreZoomRectHeight / 2;

            // The offset of the clicked point from the control centre is scaled into zoom space
            // before moving the centre, so one click pans less as zoom grows. Example: width 640,
            // X 0, zoom 100 gives an offset of 320 / 2 = 160, so the centre moves 160 to the left.
            centerpointX -= convertToZoomSpaceValue(CurrDigPreset.mfCtrlWidth / 2 - X, CurrDigPreset.mfDigPreDZoomValue);
            centerpointY -= convertToZoomSpaceValue(CurrDigPreset.mfCtrlHeight / 2 - Y, CurrDigPreset.mfDigPreDZoomValue);

            // The centre is truncated to int here; setDZoomCenterAt turns it back into a top-left
            // corner and clamps it to the control.
            setDZoomCenterAt((int)centerpointX, (int)centerpointY);
        }

        /// <summary>
        /// Converts the supplied value to the Zoomspace value 
        /// </summary>
        /// <param name="ipVal">value to be converted</param>
        /// <param name="factor">zoom factor</param>
        /// <returns>converted value</returns>
        private float convertToZoomSpaceValue(float ipVal, float factor)
        {
            float retVal;
            // Zoom value is a percentage added to 100%, so lengths shrink by (100 + factor) / 100.
            // Example: factor 100 halves a length, 640 becomes 320; factor 0 leaves it unchanged;
            // factor 500 gives one sixth.
            retVal = ipVal / ((100f + factor) / 100f);
            return retVal;
        }

        /// <summary>
        /// Sets the zoom centre point to the supplied centre point
        /// </summary>
        /// <param name="ipCenterX">X centrepoint</param>
        /// <param name="ipCenterY">Y centrepoint</param>
        private void setDZoomCenterAt(int ipCenterX, int ipCenterY)
        {
            // Only digital PTZ moves the zoom rectangle; for other types this call does nothing.
            if (CommonLib.EPtzType.Digital == mPTZType)
            {
                float positionX, positionY, positionMaxX, positionMaxY;

                // The top-left corner is the centre minus half the visible size in zoom space. At
                // zoom 0 this is the centre minus half the control width.
                positionX = ipCenterX - convertToZoomSpaceValue(CurrDigPreset.mfCtrlWidth, CurrDigPreset.mfDigPreDZoomValue) / 2;
                positionY = ipCenterY - convertToZoomSpaceValue(CurrDigPreset.mfCtrlHeight, CurrDigPreset.mfDigPreDZoomValue) / 2;
                // The largest top-left value keeps the zoom rectangle fully inside the control. It
                // is 0 when the rectangle is as large as the control.
                positionMaxX = CurrDigPreset.mfCtrlWidth - CurrDigPreset.mfDigPreZoomRectWidth;
                positionMaxY = CurrDigPreset.mfCtrlHeight - CurrDigPreset.mfDigPreZoomRectHeight;

                // A value within 0 and the maximum is taken as it is; outside, it is clamped.
                if (positionX >= 0 && positionX <= positionMaxX)
                {
                    setDZoomTLX(positionX);
                }
                else if (positionX < 0)
                {
                    setDZoomTLX(0);
                }
                else if (positionX > positionMaxX)
                {
                    setDZoomTLX(positionMaxX);
                }

                if (positionY >= 0 && positionY <= positionMaxY)
                {
                    setDZoomTLY(positionY);
                }
                else if (positionY < 0)
                {
                    setDZoomTLY(0);
                }
                else if (positionY > positionMaxY)
                {
                    setDZoomTLY(positionMaxY);
                }
            }
        }

        /// <summary>
        /// Sets the top left zoom value to the supplied value
        /// </summary>
        /// <param name="ipVal">value to be set for Top Left ZoomRect</param>
        private void setDZoomTLX(float ipVal)
        {
            // The top-left X is clamped to the range 0 to (control width minus zoom width) before
            // the thumbnail marker is derived from it.
            float maxX = CurrDigPreset.mfCtrlWidth - CurrDigPreset.mfDigPreZoomRectWidth;
            CurrDigPreset.mfDigPreZoomRectTLX = ipVal;

            if (CurrDigPreset.mfDigPreZoomRectTLX < 0)
            {
                CurrDigPreset.mfDigPreZoomRectTLX = 0;
            }
            if (CurrDigPreset.mfDigPreZoomRectTLX > maxX)
            {
                CurrDigPreset.mfDigPreZoomRectTLX = maxX;
            }

            // The thumbnail is the control scaled by 1/THUMBNAIL_SIZE_RATIO, so the marker is the
            // zoom rectangle divided by 5, inset by one pixel on each side. Example: TLX 100 and
            // width 320 give marker X from 21 to 83.
            CurrDigPreset.mfDigPreTNMarkTLX = (CurrDigPreset.mfDigPreZoomRectTLX / THUMBNAIL_SIZE_RATIO) + 1;
            CurrDigPreset.mfDigPreTNMarkBRX = ((CurrDigPreset.mfDigPreZoomRectTLX + CurrDigPreset.mfDigPreZoomRectWidth) / THUMBNAIL_SIZE_RATIO) - 1;
            // The right edge of the marker is kept inside the thumbnail width that ConnectPTZ or
            // setDigitalPreset worked out. Until then that width is still -1.
            if (CurrDigPreset.mfDigPreTNMarkBRX >= ThumNailWidth)
            {
                CurrDigPreset.mfDigPreTNMarkBRX = ThumNailWidth - 1;
            }
        }

        /// <summary>
        /// Sets the top left Y zoom value to the supplied value
        /// </summary>
        /// <param name="ipVal">value to be set for Top Left Y Zoom rect</param>
        private void setDZoomTLY(float ipVal)
        {
            // Same clamping as setDZoomTLX, applied along Y using the control height.
            float maxY = CurrDigPreset.mfCtrlHeight - CurrDigPreset.mfDigPreZoomRectHeight;
            CurrDigPreset.mfDigPreZoomRectTLY = ipVal;

            if (CurrDigPreset.mfDigPreZoomRectTLY < 0)
            {
                CurrDigPreset.mfDigPreZoomRectTLY = 0;
            }
            if (CurrDigPreset.mfDigPreZoomRectTLY > maxY)
            {
                CurrDigPreset.mfDigPreZoomRectTLY = maxY;
            }

            // The marker is the zoom rectangle divided by 5 with a one-pixel inset. Example: TLY
            // 60 and height 240 give marker Y from 13 to 59.
            CurrDigPreset.mfDigPreTNMarkTLY = CurrDigPreset.mfDigPreZoomRectTLY / THUMBNAIL_SIZE_RATIO + 1;
            CurrDigPreset.mfDigPreTNMarkBRY = (CurrDigPreset.mfDigPreZoomRectTLY + CurrDigPreset.mfDigPreZoomRectHeight) / THUMBNAIL_SIZE_RATIO - 1;
            if (CurrDigPreset.mfDigPreTNMarkBRY >= ThumNailHeight)
            {
                CurrDigPreset.mfDigPreTNMarkBRY = ThumNailHeight - 1;
            }
        }

        /// <summary>
        /// increases the specified digital zoom by the specified increment
        /// </summary>
        /// <param name="ipIncrement">increment value for digital zoom</param>
        public void increaseDZoom(int ipIncrement)
        {
            // The increment may be negative. Adding the negative of the current value resets the
            // zoom to 0.
            setDigitalZoomValue(CurrDigPreset.mfDigPreDZoomValue + ipIncrement);
        }

        /// <summary>
        /// sets the supplied digital zoom value
        /// </summary>
        /// <param name="ipDigitalZoomValue">value of digital zoom</param>
        private void setDigitalZoomValue(float ipDigitalZoomValue)
        {
            // A zoom of zero or below resets to the full view. The rectangle covers the whole
            // control, so both corners go to 0 and the value is stored as 0, never negative.
            if (0 >= ipDigitalZoomValue)
            {
                //Zoomout to the fullest
                CurrDigPreset.mfDigPreZoomRectWidth = CurrDigPreset.mfCtrlWidth;
                CurrDigPreset.mfDigPreZoomRectHeight = CurrDigPreset.mfCtrlHeight;
                CurrDigPreset.mfDigPreDZoomValue = 0;
                setDZoomTLX(0);
                setDZoomTLY(0);
            }
            else
            {
                //subsequent zoom-in operations
                if (500f < ipDigitalZoomValue)
                {
                    ipDigitalZoomValue = 500f;
                }

                // The current centre is captured before the size changes, so zooming keeps the
                // same point in the middle of the view, subject to clamping at the edges.
                float pointX = CurrDigPreset.mfDigPreZoomRectTLX + CurrDigPreset.mfDigPreZoomRectWidth / 2;
                float pointY = CurrDigPreset.mfDigPreZoomRectTLY + CurrDigPreset.mfDigPreZoomRectHeight / 2;

                //Set zoom Rectangle Height width here
                CurrDigPreset.mfDigPreZoomRectWidth = convertToZoomSpaceValue(CurrDigPreset.mfCtrlWidth, ipDigitalZoomValue);
                CurrDigPreset.mfDigPreZoomRectHeight = convertToZoomSpaceValue(CurrDigPreset.mfCtrlHeight, ipDigitalZoomValue);

                //set Zoom Rectangle tlx,tly here
                setDZoomTLX(pointX - CurrDigPreset.mfDigPreZoomRectWidth / 2);
                setDZoomTLY(pointY - CurrDigPreset.mfDigPreZoomRectHeight / 2);
                // The zoom value is stored last. Until this line, the setters above see the old
                // value; they read only the rectangle size, which has already been updated.
                CurrDigPreset.mfDigPreDZoomValue = ipDigitalZoomValue;
            }
        }
        #endregion		
        #endregion

		/// <summary>
		/// Returns the camera position; not supported, always empty
		/// </summary>
		/// <returns>empty string</returns>
		public string GetPosition() { return "";}

		public SELRABEX.Interfaces.VOID DisposeController()
		{
			mObjCgiCtrl = null;
			return nothing;
		}

        internal static string[] splitString(string parentString, string delimStr)
        {
            string[] retStr = null;
            char[] delim = delimStr.ToCharArray();
            // Each character of delimStr is a separate delimiter, and empty parts are kept.
            retStr = parentString.Split(delim);
            return retStr;
        }

        /// <summary>
        /// descriptor method
        /// </summary>
        /// <returns></returns>
        internal bool getCamInfo()
        {
            try
            {
                TXVZCameraList pobjCamList = null;

                try
                {
                    // The camera list is fetched with a 6000 ms timeout. A failure here is logged
                    // and returns false.
                    pobjCamList = new TXVZCameraList(mstrNVRIp, mstrUserName, mstrPassword, false, 6000);
                }
                catch (Exception pex)
                {
                    CommonLib.logError(ModuleName, "getCamInfo", "Unable to get camera list from NVR, " + mstrNVRIp + pex.ToString());
                    return false;
                }

                if (pobjCamList != null)
                {
                    foreach (TXVZCamera currCam in pobjCamList)
                    {
                        // Every camera whose index matches overwrites mobjCamInfo, so the last
                        // match wins. With no match, the result is still true and mobjCamInfo is
                        // left unchanged.
                        if (currCam.camIndex.Equals(miCamIndex))
                        {
                            mobjCamInfo = new CameraInfo();
                            mobjCamInfo.setCameraName(currCam.name);
                            mobjCamInfo.setCameraId(mstrNVRIp + GETCAM_CAMIDCHAR + currCam.camIndex);
                            mobjCamInfo.setCameraIndex((short)currCam.camIndex);
                            mobjCamInfo.CAMERA_COMPANY = currCam.brand;
                            mobjCamInfo.setPTZ(currCam.isPTZ);
                            mobjCamInfo.FISHEYE_CAMERA = (int)currCam.fishEye;
                            mobjCamInfo.MEGAPIXEL_CAMERA = currCam.isMegaPixel;
                            // An empty site name is stored as "Unnamed".
                            mobjCamInfo.SITE_NAME = currCam.siteName != "" ? currCam.siteName : "Unnamed";
                        }
                    }
                }
            }
			catch(WebException webex)
			{
				// A timeout returns false without logging. Other WebExceptions fall through and
				// return true.
				if(webex.Status.Equals(WebExceptionStatus.Timeout))
				{
					return false;
				}
			}
			catch (Exception pex)
            {
                CommonLib.logError(ModuleName, "getCamInfo", pex);
                return false;
            }
            return true;
        }

        /// <summary>
        /// marks the XML document as invalid when a validation error is reported
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        internal void MyValidationEventHandler(object sender, ValidationEventArgs args)
        {
            // Any validation message marks the file invalid, so readDigitalPresets will not load
            // it.
            bXMLisValid = false;
            Console.WriteLine("Validation event\n" + args.Message);
        }

        /// <summary>
		/// Reads DigitalPresets file into the specified hashtable structure
		/// </summary>
		/// <param name="htDigPresets">Hastable into which the digital presets have to be read into</param>
		/// <returns>true if read is successful, false otherwise</returns>
		public bool readDigitalPresets(ref Hashtable htDigPresets, string pstrXMLFile)
		{
			try
			{
                if (pstrXMLFile != null && File.Exists(pstrXMLFile))
                {
                    //load and validate file
                    XmlTextReader objReadTextDoc = new XmlTextReader(pstrXMLFile);
                    // With no resolver, external entities and DTDs are not fetched.
                    objReadTextDoc.XmlResolver = null;
                    XmlValidatingReader objReadDoc = new XmlValidatingReader(objReadTextDoc);
                    objReadDoc.ValidationType = ValidationType.Schema;
                    // The flag is set before reading, so only the handler can clear it.
                    bXMLisValid = true;
                    objReadDoc.ValidationEventHandler += new ValidationEventHandler(MyValidationEventHandler);
                    try
                    {
                        // Only the first node is read and validated before the reader closes, so
                        // the check does not cover the whole document.
                        objReadDoc.Read();
                    }
                    finally
                    {
                        objReadDoc.Close();
                    }
                    if (bXMLisValid)
                    {
                        XmlDocument objDoc = null;
                        XmlNodeList objZerverNodes = null, ObjCamNodes = null, objPresetNodes;

                        DigitalPreset objPreset = null;

                        objDoc = new XmlDocument();
                        objDoc.XmlResolver = null;
                        objDoc.Load(pstrXMLFile);

                        objZerverNodes = objDoc.SelectNodes(XPATHZERVER);

                        foreach (XmlNode currZerverNode in objZerverNodes)
                        {
                            //if zerver node's name attribute matches the server path
                            if (currZerverNode.Attributes != null && currZerverNode.Attributes.Count > 0 && currZerverNode.Attributes[XMLATTRNAME].Value.Equals(mstrNVRIp))
                            {
                                //get the camera nodes of this server whose name is the connected camera's index
                                ObjCamNodes = currZerverNode.SelectNodes(XMLCAMERA + "[@" + XMLATTRNAME + "='" + miCamIndex + "']");
                                foreach (XmlNode currCamNode in ObjCamNodes)
                                {
                                    //create a new hash table
                                    htDigPresets = new Hashtable();

                                    //get all preset nodes
                                    objPresetNodes = currCamNode.SelectNodes(XMLPRESET);

                                    foreach (XmlNode currPresetNode in objPresetNodes)
                                    {
                                        //create a new preset object
                                        objPreset = new DigitalPreset();
                                        //get all preset attributes
                                        if (currPresetNode.Attributes != null && currPresetNode.Attributes.Count > 0)
                                        {
                                            // Attribute and text values are parsed with the
                                            // current culture. A malformed value throws, and the
                                            // catch below reports it and returns false.
                                            objPreset.miPreset = int.Parse(currPresetNode.Attributes[XMLATTRNAME].Value);
                                        }

                                        //get all preset child nodes, which indicates the digital preset attributes
                                        foreach (XmlNode currNode in currPresetNode.ChildNodes)
                                        {
                                            switch (currNode.Name)
                                            {
                                                case XMLDZOOMVALUE:
                                                    objPreset.mfDigPreDZoomValue = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLZOOMRECTTLX:
                                                    objPreset.mfDigPreZoomRectTLX = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLZOOMRECTTLY:
                                                    objPreset.mfDigPreZoomRectTLY = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLZOOMRECTWIDTH:
                                                    objPreset.mfDigPreZoomRectWidth = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLZOOMRECTHEIGHT:
                                                    objPreset.mfDigPreZoomRectHeight = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLCONTRLWIDTH:
                                                    objPreset.mfCtrlWidth = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLCONTROLHEIGHT:
                                                    objPreset.mfCtrlHeight = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLTHUMBNAILMARKTLX:
                                                    objPreset.mfDigPreTNMarkTLX = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLTHUMBNAILMARKTLY:
                                                    objPreset.mfDigPreTNMarkTLY = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLTHUMBNAILMARKBRX:
                                                    objPreset.mfDigPreTNMarkBRX = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLTHUMBNAILMARKBRY:
                                                    objPreset.mfDigPreTNMarkBRY = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLFISHEYEMODE:
                                                    objPreset.miFisheyeMode = int.Parse(currNode.InnerText);
                                                    break;
                                                case XMLFISHEYEPAN:
                                                    objPreset.mfFisheyePan = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLFISHEYETILT:
                                                    objPreset.mfFisheyeTilt = float.Parse(currNode.InnerText);
                                                    break;
                                                case XMLFISHEYEZOOM:
                                                    objPreset.mfFisheyeZoom = float.Parse(currNode.InnerText);
                                                    break;
                                            }
                                        }
                                        //add the digital presets to the hashtable created above
                                        htDigPresets.Add(objPreset.miPreset, objPreset);
                                    }
                                }
                            }
                        }
                        // True means the file was valid and parsed, even if no presets matched
                        // this NVR.
                        return true;
                    }
                    CommonLib.showError(ModuleName, "Digital Preset document for " + mstrNVRIp + ", " + miCamIndex + " is invalid");
                }
                // A null path or a missing file returns false without showing an error.
                return false;
			}
			catch(Exception e){CommonLib.showError(ModuleName, e.ToString());return false;}
		}
		/// <summary>
		/// Creates a digital presets with the structure required and saves it as the specified file
		/// </summary>
		/// <param name="DigPresetFileName">Name of the XML file in which the digital presets have to be saved</param>
		public void createDigiPresetXmlFile(string DigPresetFileName)
		{
			XmlDocument xmldoc = new XmlDocument();
			// The file holds only an empty DigitalPresets root; AddPresetInXmlFile adds server and
			// camera nodes under it.
			xmldoc.LoadXml("<?xml version=\"1.0\"?><DigitalPresets xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"></DigitalPresets>");
			xmldoc.Save(DigPresetFileName);
		}

        /// <summary>
		/// Adds the supplied preset into the structure of an existing digital presets file
		/// </summary>
		/// <param name="strDigPresetFileName">Name of the XML file in which the supplied preset has to be saved</param>
		/// <param name="pobjPreset">the preset being inserted, with the information of its server and camera</param>
		/// <param name="FishEyeCam">true, if the camera is a fisheye camera</param>
        public void AddPresetInXmlFile(string strDigPresetFileName, DigitalPreset pobjPreset, bool FishEyeCam)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.Load(strDigPresetFileName);

                XmlNode zervernode = null;
                XmlNode cameranode = null;

                XmlNode Rootnode = doc.SelectSingleNode(XPATHDIGPRESETS);
                // Every child of the root is compared by its name attribute. If several match, the
                // last one is used.
                foreach (XmlNode childnode in Rootnode.ChildNodes)
                {
                    if (childnode.Attributes.Count > 0)
                    {
                        //if zervernode already exists, get a reference to it
                        if (pobjPreset.mstrDigPreZerverIp.Equals(childnode.Attributes[XMLATTRNAME].Value))
                        {
                            zervernode = childnode;
                        }
                    }
                }
                //create zerver if it doesnt exsist
                if (zervernode == null)
                {
                    XmlElement zerver = doc.CreateElement(XMLZERVER);
                    XmlAttribute newAttr = doc.CreateAttribute(XMLATTRNAME);
                    newAttr.Value = pobjPreset.mstrDigPreZerverIp;
                    zerver.Attributes.Append(newAttr);
                    Rootnode.InsertAfter(zerver, Rootnode.LastChild);
                    zervernode = zerver;
                }
                else
                {
                    foreach (XmlNode childnode in zervernode.ChildNodes)
                    {
                        if (childnode.Attributes.Count > 0)
                        {
                            //if cameranode already exists, get a reference to it
                            if (pobjPreset.miCamIndex.Equals(int.Parse(childnode.Attributes[XMLATTRNAME].Value)))
                            {
                                cameranode = childnode;
                            }
                        }
                    }
                }
                //create camera if it doesnt exsist
                if (cameranode == null)
                {
                    XmlElement camera = doc.CreateElement(XMLCAMERA);
                    XmlAttribute newAttr = doc.CreateAttribute(XMLATTRNAME);
                    newAttr.Value = pobjPreset.miCamIndex.ToString();
                    camera.Attributes.Append(newAttr);
                    zervernode.InsertAfter(camera, zervernode.LastChild);
                    cameranode = camera;
                }

                //check if preset already exists. if it exists, remove it , and create new preset
                bool bPresetExists = false;
                XmlNode curPresetNode = null;
                foreach (XmlNode childnode in cameranode.ChildNodes)
                {
                    if (childnode.Attributes.Count > 0)
                    {
                        //if preset node already exists, get a reference to it
                        if(pobjPreset.miPreset.Equals(int.Parse(childnode.Attributes[XMLATTRNAME].Value)))
                        {
                            curPresetNode = childnode;
                            bPresetExists = true;
                            break;
                        }
                    }
                }

                if (bPresetExists.Equals(true))
                {
                    cameranode.RemoveChild(curPresetNode);
                }

                //create new preset
                XmlElement presetElement = doc.CreateElement(XMLPRESET);
                XmlAttribute presetAttr = doc.CreateAttribute(XMLATTRNAME);
                presetAttr.Value = pobjPreset.miPreset.ToString();
                presetElement.Attributes.Append(presetAttr);

                //attach the preset children, based on camera's fisheye status
                if (FishEyeCam.Equals(false))
                {
                    XmlElement zoomvalue = doc.CreateElement(XMLDZOOMVALUE);
                    // Numbers are written with the current culture, which readDigitalPresets also
                    // uses when parsing them back.
                    zoomvalue.InnerText = pobjPreset.mfDigPreDZoomValue.ToString();
                    presetElement.AppendChild(zoomvalue);

                    XmlElement zoomrecttlx = doc.CreateElement(XMLZOOMRECTTLX);
                    zoomrecttlx.InnerText = pobjPreset.mfDigPreZoomRectTLX.ToString();
                    presetElement.AppendChild(zoomrecttlx);

                    XmlElement zoomrectTLy = doc.CreateElement(XMLZOOMRECTTLY);
                    zoomrectTLy.InnerText = pobjPreset.mfDigPreZoomRectTLY.ToString();
                    presetElement.AppendChild(zoomrectTLy);

                    XmlElement zoomrectWidth = doc.CreateElement(XMLZOOMRECTWIDTH);
                    zoomrectWidth.InnerText = (pobjPreset.mfDigPreZoomRectWidth).ToString();
                    presetElement.AppendChild(zoomrectWidth);

                    XmlElement zoomrectHeight = doc.CreateElement(XMLZOOMRECTHEIGHT);
                    zoomrectHeight.InnerText = pobjPreset.mfDigPreZoomRectHeight.ToString();
                    presetElement.AppendChild(zoomrectHeight);

                    XmlElement ctrlWidth = doc.CreateElement(XMLCONTRLWIDTH);
                    ctrlWidth.InnerText = pobjPreset.mfCtrlWidth.ToString();
                    presetElement.AppendChild(ctrlWidth);

                    XmlElement ctrlHeight = doc.CreateElement(XMLCONTROLHEIGHT);
                    ctrlHeight.InnerText = pobjPreset.mfCtrlHeight.ToString();
                    presetElement.AppendChild(ctrlHeight);

                    XmlElement thumbnailMarkTLX = doc.CreateElement(XMLTHUMBNAILMARKTLX);
                    thumbnailMarkTLX.InnerText = pobjPreset.mfDigPreTNMarkTLX.ToString();
                    presetElement.AppendChild(thumbnailMarkTLX);

                    XmlElement thumbnailMarkTLy = doc.CreateElement(XMLTHUMBNAILMARKTLY);
                    thumbnailMarkTLy.InnerText = pobjPreset.mfDigPreTNMarkTLY.ToString();
                    presetElement.AppendChild(thumbnailMarkTLy);

                    XmlElement thumbnailMarkBRx = doc.CreateElement(XMLTHUMBNAILMARKBRX);
                    thumbnailMarkBRx.InnerText = pobjPreset.mfDigPreTNMarkBRX.ToString();
                    presetElement.AppendChild(thumbnailMarkBRx);

                    XmlElement thumbnailMarkBRy = doc.CreateElement(XMLTHUMBNAILMARKBRY);
                    thumbnailMarkBRy.InnerText = pobjPreset.mfDigPreTNMarkBRY.ToString();
                    presetElement.AppendChild(thumbnailMarkBRy);
                }
                else
                {
                    XmlElement fishEyeMode = doc.CreateElement(XMLFISHEYEMODE);
                    fishEyeMode.InnerText = pobjPreset.miFisheyeMode.ToString();
                    presetElement.AppendChild(fishEyeMode);

                    XmlElement fishEyePan = doc.CreateElement(XMLFISHEYEPAN);
                    fishEyePan.InnerText = pobjPreset.mfFisheyePan.ToString();
                    presetElement.AppendChild(fishEyePan);

                    XmlElement fishEyeTilt = doc.CreateElement(XMLFISHEYETILT);
                    fishEyeTilt.InnerText = pobjPreset.mfFisheyeTilt.ToString();
                    presetElement.AppendChild(fishEyeTilt);

                    XmlElement fishEyeZoom = doc.CreateElement(XMLFISHEYEZOOM);
                    fishEyeZoom.InnerText = pobjPreset.mfFisheyeZoom.ToString();
                    presetElement.AppendChild(fishEyeZoom);
                }
                // The new preset is appended at the end, so a replaced preset moves to the last
                // position.
                cameranode.InsertAfter(presetElement, cameranode.LastChild);
                doc.Save(strDigPresetFileName);
            }
            catch (Exception pex)
            {
                // Errors are logged only. The file is saved only when every step succeeds.
                CommonLib.logError(ModuleName, "addPresetInXmlFile", pex);
            }
        }
	}
}
