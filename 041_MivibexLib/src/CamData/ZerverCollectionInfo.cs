/*
 * Keeps an in-memory registry of servers and their cameras in a Hashtable keyed by server IP
 * string, with each ServerInfo holding its own cameras under a short index. A server must be
 * registered through NewZerver or AddZerver before any camera is added for that IP, because every
 * camera method looks up the ServerInfo by IP and casts it. Cameras come either as pipe-delimited
 * records inside a newline-separated list (NewCameras passes each line to NewCamera) or as
 * explicit arguments. The get and set methods first look up the server, then the camera. If that
 * throws, they report the exception through SupportClass.showError and return null or false
 * instead of rethrowing.
 */
using System;
using System.Collections;
using System.Windows.Forms;
namespace Mivibex.Lib.CamData
{
	public class ZerverCollectionInfo
	{
		//Property arrangement
		private const string APPLNAME = "MinoLia";
		/// <summary>
		/// Zero-based positions of the fields inside one pipe-delimited camera record. NewCamera
		/// reads each field by these positions, so the order here must match the order of the
		/// sender's record.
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
		/// Exact field count a record must split into. A record with 22 or 24 fields is skipped
		/// silently rather than partially read.
		/// </summary>
		private const short LENGTH = 23;
		/// <summary>
		/// Compared with Equals, so the match is exact and case-sensitive. Any other text,
		/// including an empty field, sets the PTZ flag false.
		/// </summary>
		private const string PTZYES = "PTZYES";
		/// <summary>
		/// Same exact, case-sensitive match for the motion detection field; anything else stores
		/// false.
		/// </summary>
		private const string MOTIONYES = "MOTIONYES";
		
		/// <summary>
		/// Maps an IP string to its ServerInfo. Each method below null-checks or catches around
		/// this field before using it.
		/// </summary>
		private Hashtable htZerverList;
		/// <summary>
		/// Receives each exception caught by the accessors so it can be reported instead of
		/// propagated.
		/// </summary>
		private SupportClass objSupport;
		
		public ZerverCollectionInfo()
		{
			htZerverList = new Hashtable();
			objSupport = new SupportClass();
		}
		/// <summary>
		/// Creates a server entry keyed by its IP, not its name. Camera methods later find the
		/// server only through this same IP string.
		/// </summary>
		public void  NewZerver(string pstrZerverName, string pstrZerverIP, string pstrZerverMac)
		{
			ServerInfo objZerver = new ServerInfo();
			
			//Set the properties
			objZerver.setServerName(pstrZerverName);
			objZerver.setServerIP(pstrZerverIP);
			objZerver.setServerMac(pstrZerverMac);
			
			if (htZerverList != null)
			{
				// Hashtable.Add throws on a duplicate or null key. Nothing here catches that, so
				// registering the same IP twice throws to the caller.
				htZerverList.Add(pstrZerverIP, objZerver);
			}
		} //End of NewZerver
		
		public void  NewCameras(string pstrZerverIP, string pstrGetCamList)
		{
			// Splits the whole list into one record per line. The loop below depends on the list
			// ending with a newline.
			string[] strCamera = splitString(pstrGetCamList, "\n");
			// Stops at Length - 2 to skip the last split element, which is empty when the list
			// ends with a newline. For example, "a\nb\n" splits into three elements and only
			// indices 0 and 1 are parsed. Without a trailing newline the final record is skipped.
			// An empty list splits to one element and parses nothing.
			for (short index = 0; index <= (strCamera.Length - 2); index++)
			{
				NewCamera(pstrZerverIP, strCamera[index]);
			}
		} //End of NewCameras
		
		public void  NewCamera(string pstrZerverIP, string pstrGetCamList)
		{
			CameraInfo objCamera = new CameraInfo();
            // Fields are separated by single pipes. Empty fields still count, so "a||b" yields
            // three fields.
            string[] Camera = pstrGetCamList.Split('|');
			// Only a record of exactly LENGTH fields is parsed. Any other count leaves the camera
			// unbuilt and adds nothing.
			if (Camera.Length == LENGTH)
			{
				objCamera.setCameraName(Camera[CAM_NAME_INDEX]);
				// short.Parse throws on non-numeric or out-of-range text. That exception leaves
				// this method uncaught and, when called from NewCameras, also stops the remaining
				// records.
				objCamera.setCameraIndex(short.Parse(Camera[CAM_POSN_INDEX]));
				objCamera.CAMERA_COMPANY = Camera[CAM_COMPNAME_INDEX];
				objCamera.CAMERA_MODEL = Camera[CAM_MODEL_INDEX];
				// The record format carries no local recording status, so cameras built here keep
				// whatever CAMERA_LOCAL_REC_STATUS CameraInfo starts with.
				objCamera.CAMERA_MD_MODE = Camera[CAM_MD_MODE_INDEX];
				objCamera.CAMERA_REC_STATUS = Camera[CAM_REC_STATUS_INDEX];
				objCamera.CAMERA_AUTOPAN_FREQUENCY = Camera[CAM_AUTOPANFREQ_INDEX];
				objCamera.CAMERA_RESOLUTION = Camera[CAM_RES_INDEX];
				objCamera.CAMERA_ZOOM_STEP = Camera[CAM_ZOOM_STEP_INDEX];
				objCamera.CAMERA_ANGLE_STEP = Camera[CAM_ANGLE_STEP_INDEX];
				// The stored PTZ flag is true only for the exact PTZYES text.
				if (Camera[CAM_PTZ_STATUS_INDEX].Equals(PTZYES))
				{
					objCamera.setPTZ(true);
				}
				else
				{
					objCamera.setPTZ(false);
				}
				if (Camera[CAM_MD_STATUS_INDEX].Equals(MOTIONYES))
				{
					objCamera.CAMERA_MD_STATUS = true;
				}
				else
				{
					objCamera.CAMERA_MD_STATUS = false;
				}
				// The remaining fields are copied as raw strings; none are converted or checked.
				objCamera.CAMERA_FRAME_RATE = Camera[CAM_FPS_INDEX];
				objCamera.CAMERA_NUM_STORAGE_DAYS = Camera[CAM_NUMSTORAGE_DAYS_INDEX];
				objCamera.CAMERA_MAC_ADDRESS = Camera[CAM_MAC_ADDRESS_INDEX];
				objCamera.CAMERA_USER_ACCESS_LEVEL = Camera[CAM_USER_ACCESS_LEVEL_INDEX];
				objCamera.CAMERA_CATEGORY = Camera[CAM_CATEGORY_INDEX];
				objCamera.CAMERA_SERVER_INDEX = Camera[CAM_SERV_INDEX];
				objCamera.CAMERA_LOCKOUT_PERMISSION = Camera[CAM_LOCKOUT_PERM_INDEX];
				objCamera.CAMERA_LOCKOUT_STATUS = Camera[CAM_LOCKOUT_STATUS_INDEX];
				objCamera.CAMERA_PRESET_RESTORE_TIME = Camera[CAM_PRESET_RESTORE_INDEX];
				objCamera.CAMERA_ON_ALERT_FPS = Camera[CAM_ON_ALERT_FPS_INDEX];
				objCamera.CAMERA_ON_ALERT_RES = Camera[CAM_ON_ALERT_RES_INDEX];
				// The camera is stored under its own parsed position index. If the IP was never
				// registered, the lookup returns null and the AddCamera call throws
				// NullReferenceException, which is not caught here.
				if (htZerverList != null)
				{
					((ServerInfo) htZerverList[pstrZerverIP]).AddCamera(objCamera.getCameraIndex(), objCamera);
				}
			}
		} //End of NewCamera
		
		/// <summary>
		/// Builds a camera from explicit values instead of a record. Unlike the parsing overload,
		/// it also sets the local recording status and takes PTZ and motion status as booleans. It
		/// stores the camera under the same rules, including the uncaught failure for an
		/// unregistered IP.
		/// </summary>
		public void  NewCamera(string pstrZerverIP, string pstrCameraName, short psiCameraIndex, string pstrCompany, string pstrModel, string pstrMD_Mode, string pstrRec_Status, string pstrLocal_Rec_Status, string pstrAutopan_Frequency, string pstrResolution, string pstrZoom_Step, string pstrAngle_Step, bool pbPTZ_Status, bool pbMD_Status, string pstrFrame_Rate, string pstrNum_Storage_Days, string pstrCamera_Mac_Address, string pstrCamera_User_Access_Level, string pstrCamera_Category, string pstrServer_Index, string pstrCamera_Lockout_Permission, string pstrCamera_Lockout_Status, string pstrCamera_Preset_Restore_Time, string pstrCamera_On_Alert_Fps, string pstrCamera_On_Alert_Res)
		{
			CameraInfo objCamera = new CameraInfo();
			
			//Set the properties
			objCamera.setCameraName(pstrCameraName);
			objCamera.setCameraIndex(psiCameraIndex);
			objCamera.CAMERA_COMPANY = pstrCompany;
			objCamera.CAMERA_MODEL = pstrModel;
			objCamera.CAMERA_MD_MODE = pstrMD_Mode;
			objCamera.CAMERA_REC_STATUS = pstrRec_Status;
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
			
			if (htZerverList != null)
			{
				((ServerInfo) htZerverList[pstrZerverIP]).AddCamera(objCamera.getCameraIndex(), objCamera);
			}
		} //End of NewCamera
		
		/// <summary>
		/// Stores the caller's own ServerInfo object under the given key. The key is taken
		/// separately from the object's IP property, so the two can differ.
		/// </summary>
		public void  AddZerver(string pstrZerverIP, ServerInfo pobjZerver)
		{
			if (htZerverList != null)
			{
				htZerverList.Add(pstrZerverIP, pobjZerver);
			}
		} //End of AddZerver
		
		/// <summary>
		/// The index is supplied separately from the camera's own index, and the camera is filed
		/// under the one passed here. An unregistered IP throws NullReferenceException uncaught.
		/// </summary>
		public void  AddCamera(string pstrZerverIP, short psiCamIndex, CameraInfo pobjCamera)
		{
			if (htZerverList != null)
			{
				((ServerInfo) htZerverList[pstrZerverIP]).AddCamera(psiCamIndex, pobjCamera);
			}
		} //End of AddCamera
		
		/// <summary>
		/// Each accessor from here on follows one pattern: look up by IP, cast, read or write, and
		/// on any exception call showError and return a neutral value.
		/// </summary>
		public string getZerverName(string pstrIPAddress)
		{
            try
            {
                // An unknown IP makes the lookup return null, so calling getServerName throws
                // NullReferenceException, which is caught below.
                return ((ServerInfo)htZerverList[pstrIPAddress]).getServerName();
            }
            catch (Exception Excep)
            {
                // Callers see null both for a failed lookup and for a server whose stored name is
                // null.
                objSupport.showError(Excep, APPLNAME);
                return null;
            }
		} //End of getZerverName
		
		public void  setZerverName(string pstrIPAddress, string pstrZerverName)
		{
            try
            {
                ((ServerInfo)htZerverList[pstrIPAddress]).setServerName(pstrZerverName);
            }
            catch(Exception Excep)
            {
                objSupport.showError(Excep, APPLNAME);
            }
		} //End of setZerverName
		
		/// <summary>
		/// Returns the IP held inside the ServerInfo. After setZerverIP this can differ from the
		/// key used to find it.
		/// </summary>
		public string getZerverIP(string pstrIPAddress)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getServerIP();
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getZerverIP
		
		/// <summary>
		/// Changes only the IP stored inside ServerInfo. The Hashtable key stays the same, so later
		/// lookups must still use the original IP.
		/// </summary>
		public void  setZerverIP(string pstrIPAddress, string pstrZerverIP)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).setServerIP(pstrZerverIP);
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setZerverIP
		
		public string getZerverMac(string pstrIPAddress)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getServerMac();
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getZerverMac
		
		/// <summary>
		/// Returns false on failure, so a missing server reads the same as a local one.
		/// </summary>
		public bool getIsRemote(string pstrIPAddress)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getIsRemote();
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return false;
			}
		} //End of getIsRemote
		public void  setIsRemote(string pstrIPAddress, bool pbIsRemote)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).setIsRemote(pbIsRemote);
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setIsRemote
		
		/// <summary>
		/// The count is converted to text, so an empty server gives "0". A failed lookup gives
		/// null.
		/// </summary>
		public string getTotalCameras(string pstrIPAddress)
		{
			string strTotalCamera;
			try
			{
				strTotalCamera = ((ServerInfo) htZerverList[pstrIPAddress]).getTotalCameras().ToString();
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				strTotalCamera = null;
			}
            return strTotalCamera;
		} //End of getTotalCameras
		
		/// <summary>
		/// Two-level lookup: the server by IP, then the camera by index. A failure at either level
		/// is caught and yields null.
		/// </summary>
		public string getCameraName(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).getCameraName();
			}
			catch(Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCameraName
		
		public void  setCameraName(string pstrIPAddress, short psiCamIndex, string pstrCameraName)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).setCameraName(pstrCameraName);
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setCameraName
		
		public string getCameraCompany(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_COMPANY;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCameraCompany
		
		public string getCameraModel(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MODEL;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCameraModel
		
		public string getCamera_MD_Mode(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MD_MODE;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCamera_MD_Mode
		
		/// <summary>
		/// The recording status comes straight from the record's text field, with no
		/// interpretation.
		/// </summary>
		public string getRecStatus(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_REC_STATUS;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getRecStatus
		
		public void  setRecStatus(string pstrIPAddress, short psiCamIndex, string pstrRec_Status)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_REC_STATUS = pstrRec_Status;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setRecStatus
		
		/// <summary>
		/// Filled only by the explicit NewCamera overload or setLocalRecStatus. Cameras parsed from
		/// a record keep CameraInfo's initial value.
		/// </summary>
		public string getLocalRecStatus(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCAL_REC_STATUS;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getLocalRecStatus
		
		public void  setLocalRecStatus(string pstrIPAddress, short psiCamIndex, string pstrLocalRec_Status)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCAL_REC_STATUS = pstrLocalRec_Status;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setLocalRecStatus
		
		public string getAutopanFrequency(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_AUTOPAN_FREQUENCY;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getAutopanFrequency
		
		public void  setAutopanFrequency(string pstrIPAddress, short psiCamIndex, string strAutopan_Frequency)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_AUTOPAN_FREQUENCY = strAutopan_Frequency;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
			}
		} //End of setAutopanFrequency
		
		public string getResolution(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_RESOLUTION;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getResolution
		
		public void  setResolution(string pstrIPAddress, short psiCamIndex, string strResolution)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_RESOLUTION = strResolution;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
			}
		} //End of setResolution
		
		public string getZoomStep(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ZOOM_STEP;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getZoomStep
		
		public void  setZoomStep(string pstrIPAddress, short psiCamIndex, string strZoom_Step)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ZOOM_STEP = strZoom_Step;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
			}
		} //End of setZoomStep
		
		public string getAngleStep(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ANGLE_STEP;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getAngleStep
		
		public void  setAngleStep(string pstrIPAddress, short psiCamIndex, string strAngle_Step)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ANGLE_STEP = strAngle_Step;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setAngleStep
		
		/// <summary>
		/// False is returned both for a camera without PTZ and for any lookup failure.
		/// </summary>
		public bool getPTZStatus(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).getPTZ();
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return false;
			}
		} //End of getPTZStatus
		
		/// <summary>
		/// Like getPTZStatus, false covers both "no motion detection" and a failed lookup.
		/// </summary>
		public bool getMDStatus(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MD_STATUS;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return false;
			}
		} //End of getMDStatus
		
		/// <summary>
		/// The frame rate is kept as text; callers must parse it themselves.
		/// </summary>
		public string getFrameRate(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_FRAME_RATE;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getFrameRate
		
		public void  setFrameRate(string pstrIPAddress, short psiCamIndex, string strFrameRate)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_FRAME_RATE = strFrameRate;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setFrameRate
		
		/// <summary>
		/// The storage day count is stored and returned as text, unparsed.
		/// </summary>
		public string getNum_Storage_Day(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_NUM_STORAGE_DAYS;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getNum_Storage_Day
		
		public void  setNum_Storage_Day(string pstrIPAddress, short psiCamIndex, string strNum_Storage_Day)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_NUM_STORAGE_DAYS = strNum_Storage_Day;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setNum_Storage_Day
		
		/// <summary>
		/// The camera MAC address from the record's fifteenth field, read through the same
		/// two-level lookup.
		/// </summary>
		public string getCameraMacAddress(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_MAC_ADDRESS;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCameraMacAddress
		
		public string getUserAccessLevel(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_USER_ACCESS_LEVEL;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getUserAccessLevel
		
		public void  setUserAccessLevel(string pstrIPAddress, short psiCamIndex, string strUserAccessLevel)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_USER_ACCESS_LEVEL = strUserAccessLevel;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
			}
		} //End of setUserAccessLevel
		
		public string getCameraCategory(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_CATEGORY;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getCameraCategory
		
		public void  setCameraCategory(string pstrIPAddress, short psiCamIndex, string strCameraCategory)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_CATEGORY = strCameraCategory;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setCameraCategory
		
		/// <summary>
		/// Returns the record's server index field as text. It is unrelated to the Hashtable key,
		/// which is the IP.
		/// </summary>
		public string getServerIndex(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_SERVER_INDEX;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getServerIndex
		
		public void  setServerIndex(string pstrIPAddress, short psiCamIndex, string strServerIndex)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_SERVER_INDEX = strServerIndex;
			}
			catch (System.Exception Excep)
			{
                objSupport.showError(Excep, APPLNAME);
			}
		} //End of setServerIndex
		
		public string getLockoutPermission(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_PERMISSION;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getLockoutPermission
		
		public void  setLockoutPermission(string pstrIPAddress, short psiCamIndex, string strLockoutPermission)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_PERMISSION = strLockoutPermission;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setLockoutPermission
		
		public string getLockoutStatus(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_STATUS;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getLockoutStatus
		
		public void  setLockoutStatus(string pstrIPAddress, short psiCamIndex, string strLockoutStatus)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_LOCKOUT_STATUS = strLockoutStatus;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setLockoutStatus
		
		public string getPresetRestoreTime(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_PRESET_RESTORE_TIME;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getPresetRestoreTime
		
		public void  setPresetRestoreTime(string pstrIPAddress, short psiCamIndex, string strPresetRestoreTime)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_PRESET_RESTORE_TIME = strPresetRestoreTime;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setPresetRestoreTime
		
		public string getOnAlertFPS(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_FPS;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getOnAlertFPS
		
		/// <summary>
		/// Like every setter here, it writes the value without validation and only reports a failed
		/// lookup.
		/// </summary>
		public void  setOnAlertFPS(string pstrIPAddress, short psiCamIndex, string strOnAlertFPS)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_FPS = strOnAlertFPS;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setOnAlertFPS
		
		public string getOnAlertRes(string pstrIPAddress, short psiCamIndex)
		{
			try
			{
				return ((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_RES;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
				return null;
			}
		} //End of getOnAlertRes
		
		public void  setOnAlertRes(string pstrIPAddress, short psiCamIndex, string strOnAlertRes)
		{
			try
			{
				((ServerInfo) htZerverList[pstrIPAddress]).getCamera(psiCamIndex).CAMERA_ON_ALERT_RES = strOnAlertRes;
			}
			catch (System.Exception Excep)
			{
				objSupport.showError(Excep, APPLNAME);
			}
		} //End of setOnAlertRes
		
		//Generic routine to split Strings with specified delimiter character into an array
		public static string[] splitString(string parentString, string delimStr)
		{
			// Each character of delimStr is a separate delimiter, so ", " splits on commas and on
			// spaces. Adjacent delimiters produce empty elements, which NewCameras relies on when
			// it skips the trailing one.
			string[] strArray;
			char[] delimiter = delimStr.ToCharArray();
			strArray = parentString.Split(delimiter);
			return strArray;
		} //End of splitString
		
		//Method to check if a Zerver with the specified IP Address is there in the ZerverCollection
		public object IsZerverPresent(string pstrZerverIP)
		{
			// Returns a boxed bool typed as object, so callers must cast it before using it as a
			// condition.
			if ((htZerverList != null) && htZerverList.ContainsKey(pstrZerverIP))
			{
				return true;
			}
			
			return false;
		} //End of IsZerverPresent
		
		//Method to check if a Camera with the specified IP Address and Camera Index is there in the CameraCollection
		public object IsCameraPresent(string pstrZerverIP, short psiCamIndex)
		{
			// Checks the server key before indexing, so an unknown IP returns false instead of
			// throwing.
			if ((htZerverList != null) && htZerverList.ContainsKey(pstrZerverIP))
			{
				Hashtable htCameraList = ((ServerInfo) htZerverList[pstrZerverIP]).getCameras();
				// The short is boxed as Int16, and a boxed Int16 equals only another Int16 of the
				// same value. The camera is found only if the camera table's keys are boxed
				// shorts, as the short-typed AddCamera calls supply.
				if (htCameraList.ContainsKey(psiCamIndex))
				{
					return true;
				}
			}
			
			return false;
		} //End of IsCameraPresent
	}
}
