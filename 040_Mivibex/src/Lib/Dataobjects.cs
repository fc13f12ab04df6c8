using System;
using System.Data;
using System.Runtime.Serialization;
using PelneMex;

namespace Mivibex.Lib
{
    /// <summary>
	/// <para>
    ///					The DeviceAlert Serializable class
	/// </para>
	/// <para>
    ///		Provides methods for DeviceAlert as a serialized object
	/// </para>
	/// </summary>
    /// <seealso cref="Mivibex.Lib.VZAlert.VZAlert()">VZAlert</seealso>
    [Serializable]
    public abstract class DeviceAlert : System.Runtime.Serialization.ISerializable
    {
        #region Data Declaration
            #region private string _sControllerIP;
                /// <summary>
                /// private object for controllerIP
                /// </summary>
                private string _sControllerIP;
            #endregion

            #region private string _sControllerName;
                /// <summary>
                /// private object for controllerName
                /// </summary>
                private string _sControllerName;
            #endregion

            #region private string _sControllerMac;
                /// <summary>
                /// private object for controllerMac
                /// </summary>
                private string _sControllerMac;
            #endregion

            #region private string _sDeviceName;
                /// <summary>
                /// private object for DeviceName
                /// </summary>
                private string _sDeviceName;
            #endregion

            #region private string _sDeviceId;
                /// <summary>
                /// private object for DevideId
                /// </summary>
                private string _sDeviceId;
            #endregion

            #region private int _iDeviceIndex;
                /// <summary>
                /// private object for DeviceIndex
                /// </summary>
                private int _iDeviceIndex;
            #endregion

            #region private int _iAlertId;
                /// <summary>
                /// private object for AlertId
                /// </summary>
                private int _iAlertId;
            #endregion

            #region private string _strDbAlertId;
                /// <summary>
                /// private object for DbAlertId
                /// </summary>
                private string _strDbAlertId;
            #endregion

            #region private string _sAlertDescription;
                /// <summary>
                /// private object for AlertDescription
                /// </summary>
                private string _sAlertDescription;
            #endregion

            #region private string _sAlertCategory;
                /// <summary>
                /// private object for AlertCategory
                /// </summary>
                private string _sAlertCategory;
            #endregion

            #region private DateTime _dtAlertTime;
                /// <summary>
                /// private object for AlertTime
                /// </summary>
                private DateTime _dtAlertTime;
            #endregion

            #region private DateTime _dtAckTime;
                /// <summary>
                /// private object for AckTime
                /// </summary>
                private DateTime _dtAckTime;
            #endregion

            #region private bool _bAcknowledged;
                /// <summary>
                /// private object for Acknowldeged
                /// </summary>
                private bool _bAcknowledged;
            #endregion

            #region private Enum_AlertType _enumAlertType;
                /// <summary>
                /// private object for Enum_AlertType
                /// </summary>
                private Enum_AlertType _enumAlertType;
            #endregion

            /// <summary>
            /// The type of device raising the alert
            /// </summary>
            [Serializable]
            public enum Enum_AlertType { VZ, Ax };
        #endregion

        #region Serialible Implementation
            #region public abstract void GetObjectData(SerializationInfo info, StreamingContext ctxt);
                /// <summary>
                /// The Custom Serialization Implementation
                /// </summary>
                /// <param name="info">
                /// System.Runtime.Serialization.SerializationInfo
                /// </param>
                /// <param name="ctxt">
                /// System.Runtime.Serialization.StreamingContext
                /// </param>
                /// <returns>
                /// void
                /// </returns>
                public abstract void GetObjectData(SerializationInfo info, StreamingContext ctxt);
            #endregion
        #endregion

        #region Public Property Implementation
            #region public DeviceAlert()
                /// <summary>
                /// DeviceAlert Constructor
                /// </summary>
                public DeviceAlert()
                {
                }
            #endregion

            #region public DeviceAlert(SerializationInfo info, StreamingContext ctxt)
                /// <summary>
                /// The DeviceAlert Contructor
                /// </summary>
                public DeviceAlert(SerializationInfo info, StreamingContext ctxt)
                {
                    sControllerIP = (string)info.GetValue("ControllerIP", typeof(string));
                    sControllerName = (string)info.GetValue("ControllerName", typeof(string));
                    sControllerMac = (string)info.GetValue("ControllerMac", typeof(string));
                    sDeviceName = (string)info.GetValue("DeviceName", typeof(string));
                    sDeviceId = (string)info.GetValue("DeviceId", typeof(string));
                    iDeviceIndex = (int)info.GetValue("DeviceIndex", typeof(int));
                    sDbAlertId = (string)info.GetValue("DbAlertId", typeof(string));
                    iAlertId = (int)info.GetValue("AlertId", typeof(int));
                    sAlertDescription = (string)info.GetValue("Description", typeof(string));
                    sAlertCategory = (string)info.GetValue("Category", typeof(string));
                    dtAlertTime = (DateTime)info.GetValue("AlertTime", typeof(DateTime));
                    dtAckTime = (DateTime)info.GetValue("AckTime", typeof(DateTime));
                    bAcknowledged = (bool)info.GetValue("Acknowledged", typeof(bool));
                    AlertType = (Enum_AlertType)info.GetValue("AlertType", typeof(Enum_AlertType));
                }
            #endregion

            #region public string sControllerIP
                /// <summary>
                /// The public object getter and setter for sControllerIP
                /// </summary>
                public string sControllerIP
                {
                    get
                    {
                        return _sControllerIP;
                    }
                    set
                    {
                        _sControllerIP = value;
                    }
                }
            #endregion

            #region public string sControllerName
                /// <summary>
                /// The public object getter and setter for sControllerName
                /// </summary>
                public string sControllerName
                {
                    get
                    {
                        return _sControllerName;
                    }
                    set
                    {
                        _sControllerName = value;
                    }
                }
            #endregion

            #region public string sControllerMac
                /// <summary>
                /// The public object getter and setter for sControllerMac
                /// </summary>
                public string sControllerMac
                {
                    get
                    {
                        return _sControllerMac;
                    }
                    set
                    {
                        _sControllerMac = value;
                    }
                }
            #endregion

            #region public string sDeviceName
                /// <summary>
                /// The public object getter and setter for sDeviceName
                /// </summary>
                public string sDeviceName
                {
                    get
                    {
                        return _sDeviceName;
                    }
                    set
                    {
                        _sDeviceName = value;
                    }
                }
            #endregion

            #region public string sDeviceId
                /// <summary>
                /// The public object getter and setter for sDeviceId
                /// </summary>
                public string sDeviceId
                {
                    get
                    {
                        return _sDeviceId;
                    }
                    set
                    {
                        _sDeviceId = value;
                    }
                }
            #endregion

            #region public int iDeviceIndex
                /// <summary>
                /// The public object getter and setter for iDeviceIndex
                /// </summary>
                public int iDeviceIndex
                {
                    get
                    {
                        return _iDeviceIndex;
                    }
                    set
                    {
                        _iDeviceIndex = value;
                    }
                }
            #endregion

            #region public int iAlertId
                /// <summary>
                /// The public object getter and setter for iAlertId
                /// </summary>
                public int iAlertId
                {
                    get
                    {
                        return _iAlertId;
                    }
                    set
                    {
                        _iAlertId = value;
                    }
                }
            #endregion

            #region public string sDbAlertId
                /// <summary>
                /// The public object getter and setter for sDbAlertId
                /// </summary>
                public string sDbAlertId
                {
                    get
                    {
                        return _strDbAlertId;
                    }
                    set
                    {
                        _strDbAlertId = value;
                    }
                }
            #endregion

            #region public string sAlertDescription
                /// <summary>
                /// The public object getter and setter for sAlertDescription
                /// </summary>
                public string sAlertDescription
                {
                    get
                    {
                        return _sAlertDescription;
                    }
                    set
                    {
                        _sAlertDescription = value;
                    }
                }
            #endregion

            #region public string sAlertCategory
                /// <summary>
                /// The public object getter and setter for sAlertCategory
                /// </summary>
                public string sAlertCategory
                {
                    get
                    {
                        return _sAlertCategory;
                    }
                    set
                    {
                        _sAlertCategory = value;
                    }
                }
            #endregion

            #region public DateTime dtAlertTime
                /// <summary>
                /// The public object getter and setter for dtAlertTime
                /// </summary>
                public DateTime dtAlertTime
                {
                    get
                    {
                        return _dtAlertTime;
                    }
                    set
                    {
                        _dtAlertTime = value;
                    }
                }
            #endregion

            #region public DateTime dtAckTime
                /// <summary>
                /// The public object getter and setter for dtAckTime
                /// </summary>
                public DateTime dtAckTime
                {
                    get
                    {
                        return _dtAckTime;
                    }
                    set
                    {
                        _dtAckTime = value;
                    }
                }
            #endregion

            #region public bool bAcknowledged
                /// <summary>
                /// The public object getter and setter for bAcknowledged
                /// </summary>
                public bool bAcknowledged
                {
                    get
                    {
                        return _bAcknowledged;
                    }
                    set
                    {
                        _bAcknowledged = value;
                    }
                }
            #endregion

            #region public Enum_AlertType AlertType
                /// <summary>
                /// The public object getter and setter for AlertType
                /// </summary>
                public Enum_AlertType AlertType
                {
                    get
                    {
                        return _enumAlertType;
                    }
                    set
                    {
                        _enumAlertType = value;
                    }
                }
            #endregion
        #endregion
    }

    /// <summary>
	/// <para>
    ///					The VZAlert Serializable class
	/// </para>
	/// <para>
    ///		Provides methods for VZAlert as a serialized object
	/// </para>
	/// </summary>
    /// <seealso cref="Mivibex.Lib.VZAlert.VZAlert()">VZAlert</seealso>
    [Serializable]
    public class VZAlert : DeviceAlert
    {
        #region Data Declaration
            #region private string sCameraBrand;
                /// <summary>
                /// private object for CameraBrand
                /// </summary>
                private string sCameraBrand;
            #endregion

            #region private string sSnapShot1;
                /// <summary>
                /// private object for SnapShot1
                /// </summary>
                private string sSnapShot1;
            #endregion

            #region private string sSnapShot2;
                /// <summary>
                /// private object for SnapShot2
                /// </summary>
                private string sSnapShot2;
            #endregion

            #region private string[] sarrTargetMarkupData = new string[2] { "", "" };
                 private string[] sarrTargetMarkupData = new string[2] { "", "" };
            #endregion

            #region private string[] sarrEventMarkupData = new string[2] { "", "" };
                private string[] sarrEventMarkupData = new string[2] { "", "" };
            #endregion

            #region internal string sVZMDRegion
                /// <summary>
                /// This specifies the Region type from VZMD alert.
                /// </summary>
                internal string sVZMDRegion;
            #endregion

            #region private bool bIsRemote;
                /// <summary>
                /// private object for IsRemote
                /// </summary>
                private bool bIsRemote;
            #endregion

            #region private bool bMegaPixelCamera;
                /// <summary>
                /// private object for MegaPixelCamera
                /// </summary>
                private bool bMegaPixelCamera;
            #endregion

            #region private int iFishEyeCam;
                /// <summary>
                /// private object for FishEyeCam
                /// </summary>
                private int iFishEyeCam;
            #endregion

            #region private VideoCodec Codec;
                /// <summary>
                /// private object for Codec
                /// </summary>
                private CommonLib.VideoCodec Codec;
            #endregion
        #endregion

        #region Public Property Implementation
            #region public VZAlert()
                /// <summary>
                /// VZAlert Constructor
                /// </summary>
                /// <seealso cref="Mivibex.Lib.DeviceAlert.Enum_AlertType">Enum_AlertType</seealso>
                public VZAlert()
                {
                    bAcknowledged = false;
                    AlertType = DeviceAlert.Enum_AlertType.VZ;
                }
            #endregion

            #region public VZAlert(System.Data.DataRow ipDataRow)
                /// <summary>
                /// VZAlert Constructor
                /// </summary>
                /// <param name="ipDataRow">
                /// System.Data.DataRow
                /// </param>
                public VZAlert(System.Data.DataRow ipDataRow)
                {
                    setDbAlertId(ipDataRow["event_id"].ToString().Trim());
                    setCameraIndex(Convert.ToInt32(ipDataRow["cam_index"].ToString()));
                    setServerIP(ipDataRow["zerver_ip"].ToString().Trim());

                    if (ipDataRow["event_time"] != System.DBNull.Value)
                    {
                        setAlertTime(Convert.ToDateTime(ipDataRow["event_time"]));
                    }

                    if (ipDataRow["event_category"] != System.DBNull.Value)
                    {
                        setCategory((ipDataRow["event_category"]).ToString().Trim());
                    }

                    if (ipDataRow["event_ack_time"] != System.DBNull.Value)
                    {
                        setAckTime(Convert.ToDateTime(ipDataRow["event_ack_time"]));
                    }

                    if (ipDataRow["event_message"] != System.DBNull.Value)
                    {
                        setDescription(ipDataRow["event_message"].ToString().Trim());
                    }
                }
            #endregion

            #region public VZAlert(SerializationInfo info, StreamingContext ctxt)
                /// <summary>
                /// The VZAlert Contructor
                /// </summary>
                public VZAlert(SerializationInfo info, StreamingContext ctxt)
                    : base(info, ctxt)
                {
                    sCameraBrand = (string)info.GetValue("CameraBrand", typeof(string));
                    sSnapShot1 = (string)info.GetValue("SnapShot1", typeof(string));
                    sSnapShot2 = (string)info.GetValue("SnapShot2", typeof(string));
                    sarrTargetMarkupData = (string[])info.GetValue("TargetMarkupData", typeof(string[]));
                    sarrEventMarkupData = (string[])info.GetValue("EventMarkupData", typeof(string[]));
                    bIsRemote = (bool)info.GetValue("IsRemote", typeof(bool));
                    Codec = (CommonLib.VideoCodec)info.GetValue("CurrCodec", typeof(CommonLib.VideoCodec));
                    foreach (SerializationEntry entry in info)
                    {
                        if (entry.Name == "MegaPixelCamera") bMegaPixelCamera = info.GetBoolean(entry.Name);
                        else if (entry.Name == "FishEyeCam") iFishEyeCam = info.GetInt32(entry.Name);
                        else if (entry.Name == "VZMDRegion") sVZMDRegion = info.GetString(entry.Name);
                    }
                }
            #endregion

            #region public override void GetObjectData(SerializationInfo info, StreamingContext ctxt)
                /// <summary>
                /// Serialization Implementation
                /// </summary>
                public override void GetObjectData(SerializationInfo info, StreamingContext ctxt)
                {
                    info.AddValue("ControllerIP", sControllerIP);
                    info.AddValue("ControllerName", sControllerName);
                    info.AddValue("ControllerMac", sControllerMac);
                    info.AddValue("DeviceName", sDeviceName);
                    info.AddValue("DeviceId", sDeviceId);
                    info.AddValue("DeviceIndex", iDeviceIndex);
                    info.AddValue("DbAlertId", sDbAlertId);
                    info.AddValue("AlertId", iAlertId);
                    info.AddValue("Description", sAlertDescription);
                    info.AddValue("Category", sAlertCategory);
                    info.AddValue("AlertTime", dtAlertTime);
                    info.AddValue("AckTime", dtAckTime);
                    info.AddValue("AlertType", AlertType);
                    info.AddValue("Acknowledged", bAcknowledged);
                    info.AddValue("CameraBrand", sCameraBrand);
                    info.AddValue("SnapShot1", sSnapShot1);
                    info.AddValue("SnapShot2", sSnapShot2);
                    info.AddValue("TargetMarkupData", sarrTargetMarkupData);
                    info.AddValue("EventMarkupData", sarrEventMarkupData);
                    info.AddValue("IsRemote", bIsRemote);
                    info.AddValue("CurrCodec", Codec);
                    info.AddValue("MegaPixelCamera", bMegaPixelCamera);
                    info.AddValue("FishEyeCam", iFishEyeCam);
                    info.AddValue("VZMDRegion", sVZMDRegion);
                }
            #endregion
            
            #region public  int getAlertId()
                /// <summary>
			    /// The getAlertId routine..
			    /// </summary>
			    /// <returns>
			    /// Alert Id
			    /// </returns>
                public int getAlertId()
                {
                    return this.iAlertId;
                }
            //End: public  int getAlertId()
            #endregion

            #region public string getDbAlertId()
                /// <summary>
			    /// The getDbAlertId routine..
			    /// </summary>
			    /// <returns>
			    /// DB Alert Id
			    /// </returns>
                public string getDbAlertId()
                {
                    return this.sDbAlertId;
                }
            //End: public string getDbAlertId()
            #endregion

            #region public string getCameraId()
                /// <summary>
			    /// The getCameraId routine..
			    /// </summary>
			    /// <returns>
			    /// Camera Id in string
			    /// </returns>
                public string getCameraId()
                {
                    return this.sDeviceId;
                }
            //End: public string getCameraId()
            #endregion

            #region public string getCameraName()
                /// <summary>
			    /// The getCameraName routine..
			    /// </summary>
			    /// <returns>
			    /// Camera Name
			    /// </returns>
                public string getCameraName()
                {
                    return this.sDeviceName;
                }
            //End: public string getCameraName()
            #endregion

            #region public string getCameraBrand()
                /// <summary>
			    /// The getCameraBrand routine..
			    /// </summary>
			    /// <returns>
			    /// Camera Brand
			    /// </returns>
                public string getCameraBrand()
                {
                    return this.sCameraBrand;
                }
            //End: public string getCameraBrand()
            #endregion

            #region public string getDescription()
                /// <summary>
			    /// The getDescription routine..
			    /// </summary>
			    /// <returns>
			    /// Alert Description
			    /// </returns>
                public string getDescription()
                {
                    return this.sAlertDescription;
                }
            //End: public string getDescription()
            #endregion

            #region public string getServerName()
                /// <summary>
			    /// The getServerName routine..
			    /// </summary>
			    /// <returns>
			    /// Server Name
			    /// </returns>
                public string getServerName()
                {
                    return this.sControllerName;
                }
            //End: public string getServerName()
            #endregion

            #region public string getServerIP()
                /// <summary>
			    /// The getServerIP routine..
			    /// </summary>
			    /// <returns>
			    /// Server IP
			    /// </returns>
                public string getServerIP()
                {
                    return this.sControllerIP;
                }
            //End: public string getServerIP()
            #endregion

            #region public string getServerMac()
                /// <summary>
			    /// The getServerMac routine..
			    /// </summary>
			    /// <returns>
			    /// Server Mac
			    /// </returns>
                public string getServerMac()
                {
                    return this.sControllerMac;
                }
            //End: public string getServerMac()
            #endregion

            #region public DateTime getAlertTime()
                /// <summary>
			    /// The getAlertTime routine..
			    /// </summary>
			    /// <returns>
			    /// Alert Time
			    /// </returns>
                public DateTime getAlertTime()
                {
                    return this.dtAlertTime;
                }
            //End: public DateTime getAlertTime()
            #endregion

            #region public string getCategory()
                /// <summary>
                /// getCategory
                /// </summary>
			    /// <returns>
			    /// Event Category String Value
			    /// </returns>
                public string getCategory()
                {
                    return this.sAlertCategory;
                }
            //End: public string getCategory()
            #endregion

            #region public string getVZMDRegion()
                /// <summary>
			    /// The getVZMDRegion routine..
			    /// </summary>
			    /// <returns>
			    /// VZMD Region
			    /// </returns>
                public string getVZMDRegion()
                {
                    return this.sVZMDRegion;
                }
            //End: public string getVZMDRegion()
            #endregion

            #region public int getCameraIndex()
                /// <summary>
			    /// The getCameraIndex routine..
			    /// </summary>
			    /// <returns>
			    /// Camera Index
			    /// </returns>
                public int getCameraIndex()
                {
                    return this.iDeviceIndex;
                }
            //End: public int getCameraIndex()
            #endregion

            #region public string getSnapShot1()
                /// <summary>
			    /// The getSnapShot1 routine..
			    /// </summary>
			    /// <returns>
			    /// First SnapShot
			    /// </returns>
                public string getSnapShot1()
                {
                    return this.sSnapShot1;
                }
            //End: public string getSnapShot1()
            #endregion

            #region public string getSnapShot2()
                /// <summary>
			    /// The getSnapShot2 routine..
			    /// </summary>
			    /// <returns>
			    /// Second SnapShot
			    /// </returns>
                public string getSnapShot2()
                {
                    return this.sSnapShot2;
                }
            //End: public string getSnapShot2()
            #endregion

            #region public string getTargetMarkupData(int piIndex)
                /// <summary>
			    /// The getTargetMarkupData routine..
			    /// </summary>
			    /// <returns>
			    /// Target Markup Data
			    /// </returns>
                public string getTargetMarkupData(int piIndex)
                {
                    return this.sarrTargetMarkupData[piIndex];
                }
            //End: public string getTargetMarkupData(int piIndex)
            #endregion

            #region public string getEventMarkupData(int piIndex)
                /// <summary>
			    /// The getEventMarkupData routine..
			    /// </summary>
			    /// <returns>
			    /// Event Markup Data
			    /// </returns>
                public string getEventMarkupData(int piIndex)
                {
                    return this.sarrEventMarkupData[piIndex];
                }
            //End: public string getEventMarkupData(int piIndex)
            #endregion

            #region public bool getAcknowledged()
                /// <summary>
                /// getAcknowledged
                /// </summary>
			    /// <returns>
			    /// Boolean value for Acknowledged
			    /// </returns>
                public bool getAcknowledged()
                {
                    return this.bAcknowledged;
                }
            //End: public bool getAcknowledged()
            #endregion

            #region public DateTime getAckTime()
                /// <summary>
			    /// The getAckTime routine..
			    /// </summary>
			    /// <returns>
			    /// Acknowledge Time
			    /// </returns>
                public DateTime getAckTime()
                {
                    return this.dtAckTime;
                }
            //End: public DateTime getAckTime()
            #endregion

            #region public bool getIsRemote()
                /// <summary>
			    /// The getIsRemote routine.
			    /// </summary>
			    /// <returns>
			    /// Boolean value for IsRemote
			    /// </returns>
                public bool getIsRemote()
                {
                    return this.bIsRemote;
                }
            //End: public bool getIsRemote()
            #endregion

            #region public bool getIsMegaPixelCam()
                /// <summary>
			    /// The getIsMegaPixelCam routine..
			    /// </summary>
			    /// <returns>
			    /// Boolean value for MegaPixel Camera
			    /// </returns>
                public bool getIsMegaPixelCam()
                {
                    return this.bMegaPixelCamera;
                }
            //End: public bool getIsMegaPixelCam()
            #endregion

            #region public int getFishEyeCam()
                /// <summary>
			    /// The getFishEyeCam routine.
			    /// </summary>
			    /// <returns>
			    /// Integer determines FishEye Cam
			    /// </returns>
                public int getFishEyeCam()
                {
                    return this.iFishEyeCam;
                }
            //End: public int getFishEyeCam()
            #endregion

            #region public VideoCodec getVideoCodec()
                /// <summary>
			    /// The getVideoCodec routine.
			    /// </summary>
			    /// <returns>
			    /// enum VideoCodec
			    /// </returns>
                public CommonLib.VideoCodec getVideoCodec()
                {
                    if (Codec > 0) return Codec; else return CommonLib.VideoCodec.MJPEG;
                }
            //End: public VideoCodec getVideoCodec()
            #endregion
            
            #region public void setAlertId(int piAlertId)
                /// <summary>
			    /// The setAlertId routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setAlertId(int piAlertId)
                {
                    this.iAlertId = piAlertId;
                }
            //End: public void setAlertId(int piAlertId)
            #endregion

            #region public void setDbAlertId(string pstrDbAlertId)
                /// <summary>
			    /// The setDbAlertId routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setDbAlertId(string pstrDbAlertId)
                {
                    this.sDbAlertId = pstrDbAlertId;
                }
            //End: public void setDbAlertId(string pstrDbAlertId)
            #endregion

            #region public void setCameraId(string psCameraId)
                /// <summary>
			    /// The setCameraId routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setCameraId(string psCameraId)
                {
                    this.sDeviceId = psCameraId;
                }
            //End: public void setCameraId(string psCameraId)
            #endregion

            #region public void setCameraName(string psCameraName)
                /// <summary>
                /// The setCameraname routine.
                /// </summary>
                /// <returns>
                /// void
                /// </returns>
                public void setCameraName(string psCameraName)
                {
                    this.sDeviceName = psCameraName;
                }
            //End: public void setCameraName(string psCameraName)
            #endregion

            #region public void setCameraBrand(string psCameraBrand)
                /// <summary>
			    /// The setCameraBrand routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setCameraBrand(string psCameraBrand)
                {
                    this.sCameraBrand = psCameraBrand;
                }
            //End: public void setCameraBrand(string psCameraBrand)
            #endregion

            #region public void setDescription(string psDescription)
                /// <summary>
			    /// The setDescription routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setDescription(string psDescription)
                {
                    this.sAlertDescription = psDescription;
                }
            //End: public void setDescription(string psDescription)
            #endregion

            #region public void setServerName(string psServerName)
                /// <summary>
			    /// The setServerName routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setServerName(string psServerName)
                {
                    this.sControllerName = psServerName;
                }
            //End: public void setServerName(string psServerName)
            #endregion

            #region public void setServerIP(string psServerIP)
                /// <summary>
			    /// The setServerIP routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setServerIP(string psServerIP)
                {
                    this.sControllerIP = psServerIP;
                }
            //End: public void setServerIP(string psServerIP)
            #endregion

            #region public void setServerMac(string psServerMac)
                /// <summary>
			    /// The setServerMac routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setServerMac(string psServerMac)
                {
                    this.sControllerMac = psServerMac;
                }
            //End: public void setServerMac(string psServerMac)
            #endregion

            #region public void setAlertTime(DateTime alertTime)
                /// <summary>
			    /// The setAlertTime routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setAlertTime(DateTime alertTime)
                {
                    this.dtAlertTime = alertTime;
                }
            //End: public void setAlertTime(DateTime alertTime)
            #endregion

            #region public void setCategory(string psCategory)
                /// <summary>
			    /// The setCategory routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setCategory(string psCategory)
                {
                    this.sAlertCategory = psCategory;
                }
           //End: public void setCategory(string psCategory)
            #endregion

            #region public void setCameraIndex(int piCamIndex)
                /// <summary>
			    /// The setCameraIndex routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setCameraIndex(int piCamIndex)
                {
                    this.iDeviceIndex = piCamIndex;
                }
            //End: public void setCameraIndex(int piCamIndex)
            #endregion

            #region public void setSnapShot1(string psSnapShot1)
                /// <summary>
			    /// The setSnapShot1 routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setSnapShot1(string psSnapShot1)
                {
                    this.sSnapShot1 = psSnapShot1;
                }
            //End: public void setSnapShot1(string psSnapShot1)
            #endregion

            #region public void setSnapShot2(string psSnapShot2)
                /// <summary>
			    /// The setSnapShot2 routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setSnapShot2(string psSnapShot2)
                {
                    this.sSnapShot2 = psSnapShot2;
                }
            //End: public void setSnapShot2(string psSnapShot2)
            #endregion

            #region public void setTargetMarkupData(string psTarget,int piIndex)
                /// <summary>
			    /// The setTargetMarkupData routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setTargetMarkupData(string psTarget, int piIndex)
                {
                    this.sarrTargetMarkupData[piIndex] = psTarget;
                }
            //End: public void setTargetMarkupData(string psTarget,int piIndex)
            #endregion

            #region public void setEventMarkupData(string psEvent, int piIndex)
                /// <summary>
			    /// The setEventMarkupData routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setEventMarkupData(string psEvent, int piIndex)
                {
                    this.sarrEventMarkupData[piIndex] = psEvent;
                }
            //End: public void setEventMarkupData(string psEvent, int piIndex)
            #endregion

            #region public void setAcknowledged(bool pbAcknowledged)
                /// <summary>
			    /// The setAcknowledged routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setAcknowledged(bool pbAcknowledged)
                {
                    this.bAcknowledged = pbAcknowledged;
                }
            //End: public void setAcknowledged(bool pbAcknowledged)
            #endregion

            #region public void setAckTime(DateTime pdtAckTime)
                /// <summary>
			    /// The setAckTime routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setAckTime(DateTime pdtAckTime)
                {
                    this.dtAckTime = pdtAckTime;
                }
            //End: public void setAckTime(DateTime pdtAckTime)
            #endregion

            #region public void setIsRemote(bool pbIsRemote)
                /// <summary>
			    /// The setIsRemote routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setIsRemote(bool pbIsRemote)
                {
                    this.bIsRemote = pbIsRemote;
                }
            //End: public void setIsRemote(bool pbIsRemote)
            #endregion

            #region public void setIsMegaPixel(bool pbMegaPixelCam)
                /// <summary>
			    /// The setIsMegPixel routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setIsMegaPixel(bool pbMegaPixelCam)
                {
                    this.bMegaPixelCamera = pbMegaPixelCam;
                }
            //End: public void setIsMegaPixel(bool pbMegaPixelCam)
            #endregion

            #region public void setFishEyeCam(int piFishEyeCam)
                /// <summary>
			    /// The setFishEyeCam routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setFishEyeCam(int piFishEyeCam)
                {
                    this.iFishEyeCam = piFishEyeCam;
                }
            //End: public void setFishEyeCam(int piFishEyeCam)
            #endregion

            #region public void setVideoCodec(VideoCodec pCodec)
                /// <summary>
			    /// The setVideoCodec routine.
			    /// </summary>
			    /// <returns>
			    /// void
			    /// </returns>
                public void setVideoCodec(CommonLib.VideoCodec pCodec)
                {
                    Codec = pCodec;
                }
            #endregion
            //End: public void setVideoCodec(VideoCodec pCodec)
        #endregion
    }
}
//End: Namespace Mivibex.Lib
