/*
 * Holds a registry of video servers keyed by IP address string, each a ServerInfo that in turn
 * holds its cameras as CameraInfo devices keyed by camera index. Servers enter through NewZerver
 * or AddZerver. Cameras enter through NewCameras, which splits a newline-separated list and hands
 * each line to the string overload of NewCamera to be parsed as a pipe-separated record, or
 * through the field-by-field NewCamera overload and AddCamera. A server must be registered under
 * an IP before any camera is added for that IP. The get and set pairs look up the server by IP and
 * the camera by index, and on an exception show an error box and return null or false instead of
 * throwing.
 */
using System;
using System.Collections;

using LorlaTra;

namespace LorlaTra.CamData {

	/// <summary>
	/// Collection of servers and the cameras they hold.
	/// </summary>
	public class ZerverCollectionInfo {
		/// <summary>
		/// Used as the title of the error boxes raised by the get and set methods.
		/// </summary>
		private const String APPLNAME = "Mivibex Class Library";
		/// <summary>
		/// Zero-based positions of each field within one pipe-separated camera record parsed by
		/// NewCamera; a record must have exactly LENGTH fields in this order.
		/// </summary>
		private const short CAM_NAME_INDEX = 0;
		private const short CAM_POSN_INDEX = 1;
		private const short CAM_COMPNAME_INDEX = 2;
		private const short CAM_MODEL_INDEX = 3;
		private const short CAM_MD_MODE_INDEX = 4;
		private const short CAM_REC_STATUS_INDEX = 5;
		private const short CAM_RES_INDEX = 6;
		private const short CAM_AUTOPANFREQ_INDEX = 7;
		private const short CAM_ZOOM_STEP_INDEX = 8;
		private const short CAM_ANGLE_STEP_INDEX = 9;
		private const short CAM_PTZ_STATUS_INDEX = 10;
		private const short CAM_MD_STATUS_INDEX = 11;
		private const short CAM_FPS_INDEX = 12;
		private const short CAM_NUMSTORAGE_DAYS_INDEX = 13;
		private const short CAM_MAC_ADDRESS_INDEX = 14;
		private const short CAM_USER_ACCESS_LEVEL_INDEX = 15;
		private const short CAM_CATEGORY_INDEX = 16;
		private const short CAM_SERV_INDEX = 17;
		private const short CAM_LOCKOUT_PERM_INDEX = 18;
		private const short CAM_LOCKOUT_STATUS_INDEX = 19;
		private const short CAM_PRESET_RESTORE_INDEX = 20;
		private const short CAM_ON_ALERT_FPS_INDEX = 21;
		private const short CAM_ON_ALERT_RES_INDEX = 22;
		/// <summary>
		/// Required field count; a record that splits into any other number of fields, such as 22
		/// or 24, is ignored.
		/// </summary>
		private const short LENGTH = 23;

		/// <summary>
		/// Exact, case-sensitive markers for the PTZ and motion-detection fields; any other text,
		/// including "ptzyes" or an empty field, is read as false.
		/// </summary>
		private const String PTZYES = "PTZYES";
		private const String MOTIONYES = "MOTIONYES";
		
		/// <summary>
		/// Maps a server IP string to its ServerInfo; every lookup in this class uses, as the key,
		/// the IP given when the server was added.
		/// </summary>
		private Hashtable htZerverList;
		/// <summary>
		/// Raises the message boxes for errors caught in the accessors.
		/// </summary>
		private SupportClass objSupport;

		#region Constructor
		public ZerverCollectionInfo():base() {
			htZerverList = new Hashtable();
			objSupport = new SupportClass();
		}
		#endregion

		#region Setting the values
		
		/*Method to create a new ZServer*/
		public void NewZerver(String pstrZerverName, String pstrZerverIP, String pstrZerverMac) {
							
			// Builds the ServerInfo from name, IP and MAC, then stores it under its IP.
			ServerInfo objZerver = new ServerInfo();
			objZerver.setServerName(pstrZerverName);
			objZerver.setServerIP(pstrZerverIP);
			objZerver.setServerMac(pstrZerverMac);

			// Hashtable.Add throws ArgumentException when the IP is already a key and
			// ArgumentNullException for a null IP, so registering the same server twice fails
			// instead of replacing it.
			if (htZerverList != null)
				htZerverList.Add(pstrZerverIP, objZerver);
		}

		/*Method to split the Cameralist strings and call New camera for each camera*/
		public void NewCameras(String pstrZerverIP, String pstrGetCamList) {
			// Example: "cam1|...\ncam2|...\n" splits into three elements, the last being the empty
			// string after the final newline.
			String[] strArrGetCamList = splitString(pstrGetCamList, "\n");

			// The bound Length-2 stops before the last element, so in the example only the two
			// camera lines are parsed; if the input does not end with a newline, its final line is
			// not parsed. An empty string splits into one element and the loop does not run.
			for (short iCount = 0; iCount <= strArrGetCamList.Length-2; iCount++) {
				NewCamera(pstrZerverIP, strArrGetCamList[iCount]);
			}
		}

		/*Method to Set Camera Properties*/
		public void NewCamera(String pstrZerverIP, String pstrGetCamList) {
			CameraInfo objCamera = new CameraInfo();
			// A field that itself contains a pipe would add a field, and the length check below
			// would then ignore the whole record.
			String[] strCameraFields = splitString(pstrGetCamList, "|");

			// Records of the wrong length are dropped with no error message.
			if (strCameraFields.Length == LENGTH) {
				objCamera.setCameraName(strCameraFields[CAM_NAME_INDEX]);
				// Int16.Parse throws FormatException or OverflowException for a non-numeric or
				// out-of-range position, and nothing here catches it, so the exception reaches the
				// caller of NewCamera or NewCameras and the remaining lines are not parsed.
				objCamera.setCameraIndex(Int16.Parse(strCameraFields[CAM_POSN_INDEX]));
				objCamera.CAMERA_COMPANY = strCameraFields[CAM_COMPNAME_INDEX];
				objCamera.CAMERA_MODEL = strCameraFields[CAM_MODEL_INDEX];
				objCamera.CAMERA_MD_MODE = strCameraFields[CAM_MD_MODE_INDEX];
				objCamera.CAMERA_REC_STATUS = strCameraFields[CAM_REC_STATUS_INDEX];
				objCamera.CAMERA_AUTOPAN_FREQUENCY = strCameraFields[CAM_AUTOPANFREQ_INDEX];
				objCamera.CAMERA_RESOLUTION = strCameraFields[CAM_RES_INDEX];
				objCamera.CAMERA_ZOOM_STEP = strCameraFields[CAM_ZOOM_STEP_INDEX];
				objCamera.CAMERA_ANGLE_STEP = strCameraFields[CAM_ANGLE_STEP_INDEX];
							
				// PTZ and motion status arrive as text and become booleans by exact match against
				// the markers.
				if (strCameraFields[CAM_PTZ_STATUS_INDEX].Equals(PTZYES)) {
					objCamera.setPTZ(true);
				} else {
					objCamera.setPTZ(false);
				}

				if (strCameraFields[CAM_MD_STATUS_INDEX].Equals(MOTIONYES)) {
					objCamera.CAMERA_MD_STATUS = true;
				} else {
					objCamera.CAMERA_MD_STATUS = false;
				}

				objCamera.CAMERA_FRAME_RATE = strCameraFields[CAM_FPS_INDEX];
				objCamera.CAMERA_NUM_STORAGE_DAYS = strCameraFields[CAM_NUMSTORAGE_DAYS_INDEX];
				objCamera.CAMERA_MAC_ADDRESS = strCameraFields[CAM_MAC_ADDRESS_INDEX];
				objCamera.CAMERA_USER_ACCESS_LEVEL = strCameraFields[CAM_USER_ACCESS_LEVEL_INDEX];
				objCamera.CAMERA_CATEGORY = strCameraFields[CAM_CATEGORY_INDEX];
				objCamera.CAMERA_SERVER_INDEX = strCameraFields[CAM_SERV_INDEX];
				objCamera.CAMERA_LOCKOUT_PERMISSION = strCameraFields[CAM_LOCKOUT_PERM_INDEX];
				objCamera.CAMERA_LOCKOUT_STATUS = strCameraFields[CAM_LOCKOUT_STATUS_INDEX];
				objCamera.CAMERA_PRESET_RESTORE_TIME = strCameraFields[CAM_PRESET_RESTORE_INDEX];
				objCamera.CAMERA_ON_ALERT_FPS = strCameraFields[CAM_ON_ALERT_FPS_INDEX];
				objCamera.CAMERA_ON_ALERT_RES = strCameraFields[CAM_ON_ALERT_RES_INDEX];

				// The string record carries no local recording status, so that property is not set
				// on this path. If no server is registered under this IP, the indexer returns null
				// and the call on it throws NullReferenceException, which is not caught here.
				if (htZerverList != null) {
					((ServerInfo)htZerverList[pstrZerverIP]).AddDevice(objCamera.getCameraIndex(), objCamera);
				}
			}
		}

		/// <summary>
		/// Builds a camera from values that are already separated; unlike the string overload, it
		/// also sets the local recording status and takes PTZ and motion status directly as
		/// booleans.
		/// </summary>
		public void NewCamera(String pstrZerverIP, String pstrCameraName, short psiCameraIndex, String pstrCompany, String pstrModel,
			String pstrMD_Mode, String pstrRec_Status, String pstrLocal_Rec_Status, String pstrAutopan_Frequency, String pstrResolution,
			String pstrZoom_Step, String pstrAngle_Step, Boolean pbPTZ_Status, Boolean pbMD_Status, String pstrFrame_Rate,
			String pstrNum_Storage_Days, String pstrCamera_Mac_Address, String pstrCamera_User_Access_Level, String pstrCamera_Category,
			String pstrServer_Index, String pstrCamera_Lockout_Permission, String pstrCamera_Lockout_Status, String pstrCamera_Preset_Restore_Time,
			String pstrCamera_On_Alert_Fps, String pstrCamera_On_Alert_Res) {
				
			CameraInfo objCamera = new CameraInfo();

			objCamera.setCameraName(pstrCameraName);
			objCamera.setCameraIndex(psiCameraIndex);
			objCamera.CAMERA_COMPANY = pstrCompany;
			objCamera.CAMERA_MODEL = pstrModel;
			objCamera.CAMERA_MD_MODE = pstrMD_Mode;
			objCamera.CAMERA_REC_STATUS = pstrRec_Status;
			// This is the only place in this class where a new camera receives a local recording
			// status when it is created.
			objCamera.CAMERA_LOCAL_REC_STATUS = pstrLocal_Rec_Status;
			objCamera.CAMERA_AUTOPAN_FREQUENCY = pstrAutopan_Frequency;
			objCamera.CAMERA_RESOLUTION = pstrResolution;
			objCamera.CAMERA_ZOOM_STEP = pstrZoom_Step;
			objCamera.CAMERA_ANGLE_STEP = pstrAngle_Step;
			objCamera.setPTZ(pbPTZ_Status);
			objCamera.CAMERA_MD_STATUS = pbMD_Status;
			objCamera.CAMERA_FRAME_RATE = pstrFrame_Rate;
			objCamera.CAMERA_NUM_STORAGE_DAYS = pstrNum_Storage_Days;
			objCamera.CAMERA_MAC_ADDRESS = pstrCamera_Mac_Address;
			objCamera.CAMERA_USER_ACCESS_LEVEL = pstrCamera_User_Access_Level;
			objCamera.CAMERA_CATEGORY = pstrCamera_Category;
			objCamera.CAMERA_SERVER_INDEX = pstrServer_Index;
			objCamera.CAMERA_LOCKOUT_PERMISSION = pstrCamera_Lockout_Permission;
			objCamera.CAMERA_LOCKOUT_STATUS = pstrCamera_Lockout_Status;
			objCamera.CAMERA_PRESET_RESTORE_TIME = pstrCamera_Preset_Restore_Time;
			objCamera.CAMERA_ON_ALERT_FPS = pstrCamera_On_Alert_Fps;
			objCamera.CAMERA_ON_ALERT_RES = pstrCamera_On_Alert_Res;

			// Same requirement as the string overload: the server IP must already be registered,
			// or a NullReferenceException escapes.
			if (htZerverList != null) {
				((ServerInfo) htZerverList[pstrZerverIP]).AddDevice(objCamera.getCameraIndex(), objCamera);
			}
		}

		/*Method to Add ZServer*/
		public void AddZerver(String pstrZerverIP, ServerInfo pobjZerver) {
			// Adds a prebuilt ServerInfo; like NewZerver, a duplicate IP throws ArgumentException.
			if (htZerverList != null)
				htZerverList.Add(pstrZerverIP, pobjZerver);
		}

		/*Method to Add Camera*/
		public void AddCamera(String pstrZerverIP, short psiCamIndex, CameraInfo pobjCamera) {
			// The caller chooses the index key, which is not read from the camera object, so it
			// may differ from pobjCamera's own index.
			if (htZerverList != null) {
				((ServerInfo)htZerverList[pstrZerverIP]).AddDevice(psiCamIndex, pobjCamera);
			}
		}
		#endregion

		#region Getting the values
		
		/*Method to Get ZerverName*/
		public String getZerverName(String pstrIPAddress) {
			// Pattern for the accessors below: an IP that was never registered makes the indexer
			// return null, the cast passes, and the method call throws NullReferenceException,
			// which is caught, shown in a message box titled APPLNAME and turned into a null
			// return.
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getServerName();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		/*Method to change ZerverName*/
		public void setZerverName(String pstrIPAddress, String pstrZerverName) {
			// Setters follow the same pattern but return nothing, so a failed update is reported
			// only by the message box.
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).setServerName(pstrZerverName);
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		/*Method to get ZerverIP*/
		public String getZerverIP(String pstrIPAddress) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getServerIP();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		/*Method to change ZerverIP*/
		public void setZerverIP(String pstrIPAddress, String pstrZerverIP) {
			// Changes only the IP stored inside the ServerInfo; the hashtable key stays
			// pstrIPAddress, so later lookups must still use the old address.
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).setServerIP(pstrZerverIP);
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		/*Method to get ZerverMac*/
		public String getZerverMac(String pstrIPAddress) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getServerMac();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		/*Method to Get is Remote or not*/
		public Boolean getIsRemote(String pstrIPAddress)
		{
			// For boolean getters the failure value is false, so a missing server cannot be told
			// apart from a server that is not remote.
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getIsRemote();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return false;
			}
		}

		/*Method to change IsRemote*/
		public void setIsRemote(String pstrIPAddress, Boolean pbIsRemote)
		{
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).setIsRemote(pbIsRemote);
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		/*Method to get TotalCameras for a Server*/
		public String getTotalCameras(String pstrIPAddress) {
			// The device count is returned as text, or as null on failure.
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getTotalDevices().ToString();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		/*Method to get Camera Name*/
		public String getCameraName(String pstrIPAddress, short psiCamIndex) {
			// Camera accessors add a second lookup by index through getCamera on the server found;
			// an exception from either step is caught the same way.
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).getCameraName();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		/*Method to change Camera Name*/
		public void setCameraName(String pstrIPAddress, short psiCamIndex, String pstrCameraName) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).setCameraName(pstrCameraName);
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}
		
		/*Method to get Camera Company*/
		public String getCameraCompany(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_COMPANY;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		/*Method to get Camera Model*/
		public String getCameraModel(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MODEL;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public String getCamera_MD_Mode(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MD_MODE;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		public String getRecStatus(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_REC_STATUS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		/// <summary>
		/// The value is stored as given, with no check of its content.
		/// </summary>
		public void setRecStatus(String pstrIPAddress, short psiCamIndex, String pstrRec_Status) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_REC_STATUS = pstrRec_Status;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getLocalRecStatus(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCAL_REC_STATUS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setLocalRecStatus(String pstrIPAddress, short psiCamIndex, String pstrLocalRec_Status) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCAL_REC_STATUS = pstrLocalRec_Status;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getAutopanFrequency(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_AUTOPAN_FREQUENCY;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setAutopanFrequency(String pstrIPAddress, short psiCamIndex, String strAutopan_Frequency) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_AUTOPAN_FREQUENCY = strAutopan_Frequency;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getResolution(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_RESOLUTION;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		public void setResolution(String pstrIPAddress, short psiCamIndex, String strResolution) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_RESOLUTION = strResolution;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getZoomStep(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ZOOM_STEP;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setZoomStep(String pstrIPAddress, short psiCamIndex, String strZoom_Step) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ZOOM_STEP = strZoom_Step;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getAngleStep(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ANGLE_STEP;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setAngleStep(String pstrIPAddress, short psiCamIndex, String strAngle_Step) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ANGLE_STEP = strAngle_Step;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		/// <summary>
		/// Returns false both for a camera without PTZ and for a failed lookup.
		/// </summary>
		public Boolean getPTZStatus(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).getPTZ();
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return false;
			}
		}
		
		/// <summary>
		/// As with getPTZStatus, false is returned both for a camera without motion detection and
		/// for a failed lookup.
		/// </summary>
		public Boolean getMDStatus(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MD_STATUS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return false;
			}
		}

		public String getFrameRate(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_FRAME_RATE;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}
		
		public void setFrameRate(String pstrIPAddress, short psiCamIndex, String strFrameRate) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_FRAME_RATE = strFrameRate;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}
				
		public String getNum_Storage_Day(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_NUM_STORAGE_DAYS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setNum_Storage_Day(String pstrIPAddress, short psiCamIndex, String strNum_Storage_Day) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_NUM_STORAGE_DAYS = strNum_Storage_Day;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getCameraMacAddress(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MAC_ADDRESS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public String getUserAccessLevel(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_USER_ACCESS_LEVEL;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setUserAccessLevel(String pstrIPAddress, short psiCamIndex, String strUserAccessLevel) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_USER_ACCESS_LEVEL = strUserAccessLevel;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getCameraCategory(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_CATEGORY;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setCameraCategory(String pstrIPAddress, short psiCamIndex, String strCameraCategory) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_CATEGORY = strCameraCategory;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getServerIndex(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_SERVER_INDEX;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setServerIndex(String pstrIPAddress, short psiCamIndex, String strServerIndex) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_SERVER_INDEX = strServerIndex;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getLockoutPermission(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_PERMISSION;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setLockoutPermission(String pstrIPAddress, short psiCamIndex, String strLockoutPermission) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_PERMISSION = strLockoutPermission;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getLockoutStatus(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_STATUS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setLockoutStatus(String pstrIPAddress, short psiCamIndex, String strLockoutStatus) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_STATUS = strLockoutStatus;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}
		
		public String getPresetRestoreTime(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_PRESET_RESTORE_TIME;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setPresetRestoreTime(String pstrIPAddress, short psiCamIndex, String strPresetRestoreTime) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_PRESET_RESTORE_TIME = strPresetRestoreTime;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		/// <summary>
		/// The on-alert frame rate and resolution are kept as text exactly as received, with no
		/// parsing or range check in this class.
		/// </summary>
		public String getOnAlertFPS(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_FPS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setOnAlertFPS(String pstrIPAddress, short psiCamIndex, String strOnAlertFPS) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_FPS = strOnAlertFPS;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		public String getOnAlertRes(String pstrIPAddress, short psiCamIndex) {
			try {
				return ((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_RES;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
				return null;
			}
		}

		public void setOnAlertRes(String pstrIPAddress, short psiCamIndex, String strOnAlertRes) {
			try {
				((ServerInfo)htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_RES = strOnAlertRes;
			} catch (Exception ex) {
				objSupport.showError(ex, APPLNAME);
			}
		}

		#endregion
		
		/// <summary>
		/// Each character of delimStr is a separate delimiter, so "|\n" would split on either one;
		/// consecutive delimiters give empty elements. A null parentString or delimStr throws
		/// NullReferenceException.
		/// </summary>
		public static String[] splitString(String parentString, String delimStr) {
			String[] lcoTokens;
			char[] delim = delimStr.ToCharArray();
			lcoTokens = parentString.Split(delim);
			return lcoTokens;
		}

		/// <summary>
		/// Returns a boxed Boolean typed as Object, so callers must cast or unbox it before testing
		/// it.
		/// </summary>
		public Object IsZerverPresent(String pstrZerverIP) {
			if (htZerverList != null) {
				if (htZerverList.ContainsKey(pstrZerverIP) == true) {
					return true;
				}
			}
			
			return false;
		}

		/// <summary>
		/// Checks both levels without throwing, and returns false when the server IP is unknown or
		/// the camera index is absent.
		/// </summary>
		public Object IsCameraPresent(String pstrZerverIP, short psiCamIndex) {
		    Hashtable htCameraList;

            
			if (htZerverList != null) {
				if (htZerverList.ContainsKey(pstrZerverIP) == true) {
					htCameraList = ((ServerInfo)htZerverList[pstrZerverIP]).getDevices();

					// The short key is boxed, and Hashtable compares keys with Equals; a boxed
					// short never equals a boxed int of the same value, so the camera is found
					// only if it was stored under a short key, as AddCamera passes.
					if(htCameraList.ContainsKey(psiCamIndex) == true) {
						return true;
					}
				}
			}
			
			return false;
		}
	}
}
