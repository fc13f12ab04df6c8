/*
 * Describes one camera as a DeviceInfo: its map position, lock flag, direction and PTZ flag, plus
 * a long set of string and flag settings that are only stored and returned. Custom serialization
 * writes nine values under its own keys, and the matching constructor reads them back, so every
 * other value returns as its default after a round trip. The copy constructor copies a similar
 * core subset. Get/set methods and uppercase properties both work on the same fields, some of them
 * inherited from DeviceInfo.
 */
using System;
using System.Runtime.Serialization;

namespace LorlaTra.CamData
{
    [Serializable()]
    public class CameraInfo : DeviceInfo
    {
        /// <summary>
        /// Display index exposed through DISPINDEX; the copy constructor copies it, but
        /// serialization does not.
        /// </summary>
        private Int16 siIndex;
        /// <summary>
        /// Camera index, serialized under "camIndex" and separate from the display index above.
        /// </summary>
        private Int16 iCameraIndex;
        private String strServerName;
        /// <summary>
        /// Direction value, stored and returned as given; no range is enforced here.
        /// </summary>
        private int iDirection;

        //New Properties for Site Implementation
        private String strCompany;

        /// <summary>
        /// Apart from bPTZ_Status, the settings from here down are reached only through their
        /// accessors; neither the copy constructor nor serialization carries them.
        /// </summary>
        private string strModel;
        private string strMD_Mode;
        private string strRec_Status;
        private string strLocal_Rec_Status;

        private string strAutopan_Frequency;
        private string strResolution;
        private string strZoom_Step;
        private string strAngle_Step;
        /// <summary>
        /// PTZ flag, one of the few settings that is both copied and serialized.
        /// </summary>
        private bool bPTZ_Status;
        private bool bMD_Status;
        private string strFrame_Rate;
        private string strNum_Storage_Days;
        private string strCamera_Mac_Address;
        private string strCamera_User_Access_Level;
        private string strCamera_Category;
        private string strServer_Index;
        private string strCamera_Lockout_Permission;
        private string strCamera_Lockout_Status;
        private string strCamera_Preset_Restore_Time;
        private string strCamera_On_Alert_Fps;
        private string strCamera_On_Alert_Res;
        private bool bMegaPixelCamera;
        private int iFishEyeCamera;

        // The unique ID of the camera
        private String strUniqueId;
        //codec
        private String strCodec;

        public CameraInfo()
        {
        }

        /// <summary>
        /// Copies controller IP, both indexes, server and device names, ID, location, lock flag,
        /// direction, PTZ flag and site name, and sets the device type to Camera; codec, unique ID
        /// and all the other settings stay at their defaults. objCamera must not be null, since
        /// every line reads from it.
        /// </summary>
        public CameraInfo(CameraInfo objCamera)
        {
            this.strControllerIP = objCamera.strControllerIP;
            this.siIndex = objCamera.siIndex;
            this.strServerName = objCamera.strServerName;
            this.strDeviceName = objCamera.strDeviceName;
            this.strDeviceId = objCamera.strDeviceId;
            this.enumDevice = DeviceType.Camera;
            this.iCameraIndex = objCamera.iCameraIndex;
            this.iLocX = objCamera.iLocX;
            this.iLocY = objCamera.iLocY;
            this.bLockPosition = objCamera.bLockPosition;
            this.iDirection = objCamera.iDirection;
            this.bPTZ_Status = objCamera.bPTZ_Status;
            this.strSiteName = objCamera.strSiteName;
        }

        /// <summary>
        /// The formatter calls this instead of a parameterless constructor when deserializing. It
        /// reads only the keys GetObjectData writes, and GetValue throws if a key is missing. The
        /// base constructor run here is the parameterless one, so the base's own key names are not
        /// read. Server name, display index and site name are not restored.
        /// </summary>
        public CameraInfo(SerializationInfo info, StreamingContext ctxt)
        {
            this.strDeviceName = (String)info.GetValue("camName", typeof(String));
            this.strDeviceId = (String)info.GetValue("camId", typeof(String));
            this.iCameraIndex = (Int16)info.GetValue("camIndex", typeof(Int16));
            this.iLocX = (int)info.GetValue("X", typeof(int));
            this.iLocY = (int)info.GetValue("Y", typeof(int));
            this.bLockPosition = (bool)info.GetValue("LockPos", typeof(bool));
            this.iDirection = (int)info.GetValue("Direction", typeof(int));
            this.bPTZ_Status = (bool)info.GetValue("PTZ", typeof(bool));
            this.strControllerIP = (String)info.GetValue("zerverIp", typeof(String));
        }

        /// <summary>
        /// Key names here must match the deserialization constructor exactly, including "zerverIp";
        /// renaming one side stops previously written data from being read. X and Y go through the
        /// base properties backed by iLocX and iLocY.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("zerverIp", strControllerIP);
            info.AddValue("camName", strDeviceName);
            info.AddValue("camId", strDeviceId);
            info.AddValue("camIndex", iCameraIndex);
            info.AddValue("X", X);
            info.AddValue("Y", Y);
            info.AddValue("LockPos", bLockPosition);
            info.AddValue("Direction", iDirection);
            info.AddValue("PTZ", bPTZ_Status);
        }

        public Int16 DISPINDEX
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
        /// Another name for the inherited ControllerIP; both read and write strControllerIP.
        /// </summary>
        public String ZerverIP
        {
            get
            {
                return strControllerIP;
            }
            set
            {
                strControllerIP = value;
            }
        }

        /// <summary>
        /// Always reports Camera, whatever enumDevice holds.
        /// </summary>
        public override DeviceType GetDeviceType()
        {
            return DeviceType.Camera;
        }

        public String getServerName()
        {
            return strServerName;
        }

        /// <summary>
        /// getDeviceId and getCameraId return the same inherited ID field.
        /// </summary>
        public override string getDeviceId()
        {
            return strDeviceId;
        }

        public String getCameraId()
        {
            return strDeviceId;
        }

        public String getCameraName()
        {
            return strDeviceName;
        }

        public Int16 getCameraIndex()
        {
            return iCameraIndex;
        }

        /// <summary>
        /// getX and getY read the base X and Y properties, and setX and setY write the same backing
        /// fields directly, so both paths share one position.
        /// </summary>
        public int getX()
        {
            return X;
        }

        public int getY()
        {
            return Y;
        }

        public bool getLockPos()
        {
            return bLockPosition;
        }

        public int getDirection()
        {
            return iDirection;
        }

        public bool getPTZ()
        {
            return bPTZ_Status;
        }

        public String getCodec()
        {
            return strCodec;
        }

        public void setServerName(String psServerName)
        {
            strServerName = psServerName;
        }

        public void setCameraId(String psCameraId)
        {
            strDeviceId = psCameraId;
        }

        public void setCameraName(String psCameraName)
        {
            strDeviceName = psCameraName;
        }

        public void setCameraIndex(Int16 piCameraIndex)
        {
            iCameraIndex = piCameraIndex;
        }

        public void setX(int pX)
        {
            iLocX = pX;
        }

        public void setY(int pY)
        {
            iLocY = pY;
        }

        public void setLockPos(bool pbLock)
        {
            bLockPosition = pbLock;
        }

        public void setDirection(int piDirection)
        {
            iDirection = piDirection;
        }

        public void setPTZ(bool pbPTZ)
        {
            bPTZ_Status = pbPTZ;
        }

        public void setCodec(String pstrCodec)
        {
            strCodec = pstrCodec;
        }

        /// <summary>
        /// The uppercase properties below are plain field accessors with no validation; settings
        /// that look numeric, such as frame rate or storage days, are kept as strings.
        /// </summary>
        public String CAMERA_COMPANY
        {
            get { return strCompany; }
            set { strCompany = value; }
        }

        public string CAMERA_MODEL
        {
            get { return strModel; }
            set { strModel = value; }
        }

        public string CAMERA_MD_MODE
        {
            get { return strMD_Mode; }
            set { strMD_Mode = value; }
        }
        public string CAMERA_REC_STATUS
        {
            get { return strRec_Status; }
            set { strRec_Status = value; }
        }

        public string CAMERA_LOCAL_REC_STATUS
        {
            get { return strLocal_Rec_Status; }
            set { strLocal_Rec_Status = value; }
        }

        public string CAMERA_AUTOPAN_FREQUENCY
        {
            get { return strAutopan_Frequency; }
            set { strAutopan_Frequency = value; }
        }
        public string CAMERA_RESOLUTION
        {
            get { return strResolution; }
            set { strResolution = value; }
        }

        public string CAMERA_ZOOM_STEP
        {
            get { return strZoom_Step; }
            set { strZoom_Step = value; }
        }
        public string CAMERA_ANGLE_STEP
        {
            get { return strAngle_Step; }
            set { strAngle_Step = value; }
        }
        public bool CAMERA_MD_STATUS
        {
            get { return bMD_Status; }
            set { bMD_Status = value; }
        }
        public string CAMERA_FRAME_RATE
        {
            get { return strFrame_Rate; }
            set { strFrame_Rate = value; }
        }
        public string CAMERA_NUM_STORAGE_DAYS
        {
            get { return strNum_Storage_Days; }
            set { strNum_Storage_Days = value; }
        }
        public string CAMERA_MAC_ADDRESS
        {
            get { return strCamera_Mac_Address; }
            set { strCamera_Mac_Address = value; }
        }
        public string CAMERA_USER_ACCESS_LEVEL
        {
            get { return strCamera_User_Access_Level; }
            set { strCamera_User_Access_Level = value; }
        }
        public string CAMERA_CATEGORY
        {
            get { return strCamera_Category; }
            set { strCamera_Category = value; }
        }
        public string CAMERA_SERVER_INDEX
        {
            get { return strServer_Index; }
            set { strServer_Index = value; }
        }
        public string CAMERA_LOCKOUT_PERMISSION
        {
            get { return strCamera_Lockout_Permission; }
            set { strCamera_Lockout_Permission = value; }
        }
        public string CAMERA_LOCKOUT_STATUS
        {
            get { return strCamera_Lockout_Status; }
            set { strCamera_Lockout_Status = value; }
        }
        public string CAMERA_PRESET_RESTORE_TIME
        {
            get { return strCamera_Preset_Restore_Time; }
            set { strCamera_Preset_Restore_Time = value; }
        }
        public string CAMERA_ON_ALERT_FPS
        {
            get { return strCamera_On_Alert_Fps; }
            set { strCamera_On_Alert_Fps = value; }
        }
        public string CAMERA_ON_ALERT_RES
        {
            get { return strCamera_On_Alert_Res; }
            set { strCamera_On_Alert_Res = value; }
        }
        // New property for MegaPixel Camera support
        public bool MEGAPIXEL_CAMERA
        {
            get { return bMegaPixelCamera; }
            set { bMegaPixelCamera = value; }
        }
        // New property to identify FishEye Camera Model
        public int FISHEYE_CAMERA
        {
            // Typed int rather than bool; the value is stored as given.
            get { return iFishEyeCamera; }
            set { iFishEyeCamera = value; }
        }
        /// <summary>
        /// Kept apart from DeviceId, which is the ID the association classes compare for equality.
        /// </summary>
        public String UNIQUE_ID
        {
            get { return strUniqueId; }
            set { strUniqueId = value; }
        }
    }
}
