/*
 * Holds one camera's identity, its position and lock state, its direction, a PTZ flag and a set of
 * settings, and serializes itself through ISerializable. Serialization writes and reads only eight
 * fields under fixed keys. The display index, the server name and every CAMERA_*, site, megapixel
 * and fisheye value therefore come back as null, false or zero after a round trip. The copy
 * constructor copies a different set of ten fields. Getters, setters and properties only read and
 * write fields, and none of them validates a value.
 */
using System;
using System.Runtime.Serialization;

namespace Mivibex.Lib.CamData
{
	/// <summary>
	/// Summary description for CameraInfo.
	/// </summary>
	[Serializable]
	public class CameraInfo : ISerializable
	{
		/// <summary>
		/// Backing field for DISPINDEX. The copy constructor copies it, but GetObjectData does not
		/// write it.
		/// </summary>
		private short siIndex;

		private string strCameraName;
		private string strCameraId;
		private short iCameraIndex;

		/// <summary>
		/// X and Y are stored exactly as set, with no range check, and are serialized under the
		/// keys "X" and "Y".
		/// </summary>
		private int X;
		private int Y;
		
		/// <summary>
		/// Set only by setServerName or the copy constructor, and never serialized.
		/// </summary>
		private string strServerName;

		private bool bLockPosition;
		/// <summary>
		/// Kept as a plain int; nothing in this class limits its range or gives it a meaning.
		/// </summary>
		private int iDirection;

		/// <summary>
		/// These settings are kept as raw strings, except PTZ and MD status, which are bools. None
		/// is parsed or checked, so callers must convert numeric-looking ones such as frame rate or
		/// storage days themselves.
		/// </summary>
		private string strCompany;	//COMPANY
		private string strModel;	//MODEL
		private string strMD_Mode;	//MD_MODE
		private string strRec_Status;	//REC_STATUS
		private string strLocal_Rec_Status;	//LOCAL_REC_STATUS
		private string strAutopan_Frequency;
		private string strResolution;	//RESOLUTION
		private string strZoom_Step;	//ZOOM_STEP
		private string strAngle_Step;	//ANGLE_STEP
		private bool bPTZ_Status;	//PTZ_STATUS
		private bool bMD_Status;	//MD_STATUS
		private string strFrame_Rate;	//FRAME_RATE
		private string strNum_Storage_Days;	//NUM_STORAGE_DAYS
		private string strCamera_Mac_Address;	//CAMERA_MAC_ADDRESS
		private string strCamera_User_Access_Level;	//CAMERA_USER_ACCESS_LEVEL
		private string strCamera_Category;	//CAMERA_CATEGORY
		private string strServer_Index;	//SERVER_INDEX
		private string strCamera_Lockout_Permission;	//CAMERA_LOCKOUT_PERMISSION
		private string strCamera_Lockout_Status;	//CAMERA_LOCKOUT_STATUS
		private string strCamera_Preset_Restore_Time;	//CAMERA_PRESET_RESTORE_TIME
		private string strCamera_On_Alert_Fps;	//CAMERA_ON_ALERT_FPS
		private string strCamera_On_Alert_Res;	//CAMERA_ON_ALERT_RES
		private string strSiteName;
		private bool bMegaPixelCamera;
		private int iFishEyeCamera;

		/// <summary>
		/// Leaves every string null, every number zero and every flag false.
		/// </summary>
		public CameraInfo()
		{
		}

		/// <summary>
		/// Copies siIndex, the server name, name, id, index, X, Y, lock, direction and PTZ status.
		/// Every CAMERA_* string, MD status, site name, megapixel and fisheye value keeps its
		/// default in the new object. A null objCamera throws NullReferenceException.
		/// </summary>
		public CameraInfo(CameraInfo objCamera)
		{
			this.siIndex = objCamera.siIndex;
			this.strServerName = objCamera.strServerName;
			this.strCameraName = objCamera.strCameraName;
			this.strCameraId = objCamera.strCameraId;
			this.iCameraIndex = objCamera.iCameraIndex;
			this.X = objCamera.X;
			this.Y = objCamera.Y;
			this.bLockPosition = objCamera.bLockPosition;
			this.iDirection = objCamera.iDirection;
			this.bPTZ_Status = objCamera.bPTZ_Status;
		}

		/// <summary>
		/// The formatter calls this when deserializing. Its keys must match those written by
		/// GetObjectData, because GetValue throws SerializationException for a missing key. Fields
		/// not read here keep their defaults.
		/// </summary>
		public CameraInfo(SerializationInfo info, StreamingContext ctxt)
		{
			this.strCameraName	= (string)info.GetValue("camName", typeof(string));
			this.strCameraId	= (string)info.GetValue("camId", typeof(string));
			// GetValue is asked for Int16, so the boxed result matches the (short) unboxing cast.
			// Requesting typeof(int) here would make that cast throw InvalidCastException.
			this.iCameraIndex	= (short)info.GetValue("camIndex", typeof(short));
			this.X				= (int)info.GetValue("X", typeof(int));
			this.Y				= (int)info.GetValue("Y", typeof(int));
			this.bLockPosition	= (bool)info.GetValue("LockPos", typeof(bool));
			this.iDirection		= (int)info.GetValue("Direction", typeof(int));
			this.bPTZ_Status	= (bool)info.GetValue("PTZ", typeof(bool));
		}

		/// <summary>
		/// Writes exactly the eight keys the deserialization constructor reads. A new field needs
		/// the same key added on both sides, or GetValue throws when reading it back.
		/// </summary>
		public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
		{
			info.AddValue("camName", this.strCameraName);
			info.AddValue("camId", this.strCameraId);
			info.AddValue("camIndex", this.iCameraIndex);
			info.AddValue("X", this.X);
			info.AddValue("Y", this.Y);
			info.AddValue("LockPos", this.bLockPosition);
			info.AddValue("Direction", this.iDirection);
			info.AddValue("PTZ", this.bPTZ_Status);
		}

		public short DISPINDEX
		{
			get
			{
				return siIndex;
			}
			set
			{
				siIndex = value;
			}
		}

		/// <summary>
		/// Returns null after deserialization until setServerName is called again, because the
		/// server name is not serialized.
		/// </summary>
		public string getServerName()
		{
			return this.strServerName;
		}

		public string getCameraId()
		{
			return this.strCameraId;
		}

		public string getCameraName()
		{
			return this.strCameraName;
		}

		public short getCameraIndex()
		{
			return this.iCameraIndex;
		}

		public int getX()
		{
			return this.X;
		}

		public int getY()
		{
			return this.Y;
		}

		public bool getLockPos()
		{
			return this.bLockPosition;
		}

		public int getDirection()
		{
			return this.iDirection;
		}

		public bool getPTZ()
		{
			return this.bPTZ_Status;
		}

		public void setServerName(String psServerName)
		{
			this.strServerName = psServerName;
		}

		public void setCameraId(String psCameraId)
		{
			this.strCameraId = psCameraId;
		}

		public void setCameraName(String psCameraName)
		{
			this.strCameraName = psCameraName;
		}

		/// <summary>
		/// Accepts any short, including negative values. ServerInfo.AddCamera takes its own index
		/// argument and does not read this one, so the two indexes can differ.
		/// </summary>
		public void setCameraIndex(short piCameraIndex)
		{
			this.iCameraIndex = piCameraIndex;
		}

		public void setX(int pX)
		{
			this.X = pX;
		}

		public void setY(int pY)
		{
			this.Y = pY;
		}

		public void setLockPos(bool pbLock)
		{
			this.bLockPosition = pbLock;
		}

		public void setDirection(int piDirection)
		{
			this.iDirection = piDirection;
		}

		public void setPTZ(bool pbPTZ)
		{
			this.bPTZ_Status = pbPTZ;
		}
		
		/// <summary>
		/// CAMERA_COMPANY and the CAMERA_* properties after it pass values straight through to
		/// their fields without conversion. The copy constructor and serialization both drop these
		/// values.
		/// </summary>
		public string CAMERA_COMPANY
		{
			get
			{
				return this.strCompany;
			}

			set
			{
				strCompany = value;
			}
		}

		public string CAMERA_MODEL
		{
			get
			{
				return this.strModel;
			}

			set
			{
				this.strModel = value;
			}
		}

		public string CAMERA_MD_MODE
		{
			get
			{
				return this.strMD_Mode;
			}

			set
			{
				this.strMD_Mode = value;
			}
		}

		public string CAMERA_REC_STATUS
		{
			get
			{
				return this.strRec_Status;
			}

			set
			{
				this.strRec_Status = value;
			}
		}

		public string CAMERA_LOCAL_REC_STATUS
		{
			get
			{
				return this.strLocal_Rec_Status;
			}

			set
			{
				this.strLocal_Rec_Status = value;
			}
		}

		public string CAMERA_AUTOPAN_FREQUENCY
		{
			get
			{
				return this.strAutopan_Frequency;
			}

			set
			{
				this.strAutopan_Frequency = value;
			}
		}

		public string CAMERA_RESOLUTION
		{
			get
			{
				return this.strResolution;
			}

			set
			{
				this.strResolution = value;
			}
		}

		public string CAMERA_ZOOM_STEP
		{
			get
			{
				return this.strZoom_Step;
			}

			set
			{
				this.strZoom_Step = value;
			}
		}

		public string CAMERA_ANGLE_STEP
		{
			get
			{
				return this.strAngle_Step;
			}

			set
			{
				this.strAngle_Step = value;
			}
		}

		public bool CAMERA_MD_STATUS
		{
			get
			{
				return this.bMD_Status;
			}

			set
			{
				this.bMD_Status = value;
			}
		}

		public string CAMERA_FRAME_RATE
		{
			get
			{
				return this.strFrame_Rate;
			}

			set
			{
				this.strFrame_Rate = value;
			}
		}

		public string CAMERA_NUM_STORAGE_DAYS
		{
			get
			{
				return this.strNum_Storage_Days;
			}

			set
			{
				this.strNum_Storage_Days = value;
			}
		}

		public string CAMERA_MAC_ADDRESS
		{
			get
			{
				return this.strCamera_Mac_Address;
			}

			set
			{
				this.strCamera_Mac_Address = value;
			}
		}

		public string CAMERA_USER_ACCESS_LEVEL
		{
			get
			{
				return this.strCamera_User_Access_Level;
			}

			set
			{
				this.strCamera_User_Access_Level = value;
			}
		}

		public string CAMERA_CATEGORY
		{
			get
			{
				return this.strCamera_Category;
			}

			set
			{
				this.strCamera_Category = value;
			}
		}

		public string CAMERA_SERVER_INDEX
		{
			get
			{
				return this.strServer_Index;
			}

			set
			{
				this.strServer_Index = value;
			}
		}

		public string CAMERA_LOCKOUT_PERMISSION
		{
			get
			{
				return this.strCamera_Lockout_Permission;
			}

			set
			{
				this.strCamera_Lockout_Permission = value;
			}
		}

		public string CAMERA_LOCKOUT_STATUS
		{
			get
			{
				return this.strCamera_Lockout_Status;
			}

			set
			{
				this.strCamera_Lockout_Status = value;
			}
		}

		public string CAMERA_PRESET_RESTORE_TIME
		{
			get
			{
				return this.strCamera_Preset_Restore_Time;
			}

			set
			{
				this.strCamera_Preset_Restore_Time = value;
			}
		}

		public string CAMERA_ON_ALERT_FPS
		{
			get
			{
				return this.strCamera_On_Alert_Fps;
			}

			set
			{
				this.strCamera_On_Alert_Fps = value;
			}
		}

		public string CAMERA_ON_ALERT_RES
		{
			get
			{
				return this.strCamera_On_Alert_Res;
			}

			set
			{
				this.strCamera_On_Alert_Res = value;
			}
		}


		public string SITE_NAME
		{
			get
			{
				return this.strSiteName;
			}

			set
			{
				this.strSiteName = value;
			}
		}

		public bool MEGAPIXEL_CAMERA
		{
			get
			{
				return this.bMegaPixelCamera;
			}

			set
			{
				this.bMegaPixelCamera = value;
			}
		}

		/// <summary>
		/// An int rather than a bool, so any value, not just 0 or 1, passes through unchanged.
		/// </summary>
		public int FISHEYE_CAMERA
		{
			get
			{
				return this.iFishEyeCamera;
			}

			set
			{
				this.iFishEyeCamera = value;
			}
		}

		
	}
}
