/*
 * Abstract base for devices on a map: controller IP, name, ID, device type, map coordinates, a
 * position lock and a site name, kept in protected fields that subclasses set directly. It
 * implements ISerializable but leaves GetObjectData abstract, so each subclass picks its own key
 * names. Its own deserialization constructor reads a generic key set that CameraInfo and
 * DoorReaderInfo do not chain to.
 */
using System;
using System.Runtime.Serialization;

namespace LorlaTra.CamData
{
    [Serializable()]
    public abstract class DeviceInfo : ISerializable
    {
        /// <summary>
        /// Protected so that subclass constructors can fill these without going through the
        /// properties.
        /// </summary>
        protected string strControllerIP;
        protected string strDeviceName;
        protected string strDeviceId;
        protected DeviceType enumDevice;
        protected int iLocX;
        protected int iLocY;
        protected bool bLockPosition;
        protected string strSiteName;
        

        /// <summary>
        /// Each subclass writes its own keys and must read them back under the same names in its
        /// (SerializationInfo, StreamingContext) constructor.
        /// </summary>
        public abstract void GetObjectData(SerializationInfo info, StreamingContext ctxt);
        public abstract DeviceType GetDeviceType();
        public abstract string getDeviceId();


        public DeviceInfo()
        {
        }

        /// <summary>
        /// Copies the shared fields but not enumDevice; the lock flag goes through the LockPosition
        /// property, which reads and writes bLockPosition.
        /// </summary>
        public DeviceInfo(DeviceInfo objDevice)
        {
            this.strControllerIP = objDevice.strControllerIP;
            this.strDeviceName = objDevice.strDeviceName;
            this.strDeviceId = objDevice.strDeviceId;
            this.iLocX = objDevice.iLocX;
            this.iLocY = objDevice.iLocY;
            this.LockPosition = objDevice.LockPosition;
            this.strSiteName = objDevice.strSiteName;
        }

        /// <summary>
        /// Reads controllerIp, unitName, unitId, X, Y and LockPos. Site name and device type are
        /// not read, and a missing key makes GetValue throw.
        /// </summary>
        public DeviceInfo(SerializationInfo info, StreamingContext ctxt)
        {
            this.strControllerIP = (String)info.GetValue("controllerIp", typeof(String));
            this.strDeviceName = (String)info.GetValue("unitName", typeof(String));
            this.strDeviceId = (String)info.GetValue("unitId", typeof(String));
            this.iLocX = (int)info.GetValue("X", typeof(int));
            this.iLocY = (int)info.GetValue("Y", typeof(int));
            this.bLockPosition = (bool)info.GetValue("LockPos", typeof(bool));
        }

        public string ControllerIP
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

        public string DeviceId
        {
            get { return strDeviceId; }
            set { strDeviceId = value; }
        }

        public string DeviceName
        {
            get
            {
                return strDeviceName;
            }
            set { strDeviceName = value; }
        }

        public int X
        {
            get
            {
                return iLocX;
            }
            set
            {
                iLocX = value;
            }
        }

        public int Y
        {
            get
            {
                return iLocY;
            }
            set
            {
                iLocY = value;
            }
        }

        public bool LockPosition
        {
            get { return bLockPosition; }
            set { bLockPosition = value; }
        }
        public string SITE_NAME
        {
            get
            {
                return strSiteName;
            }
            set { strSiteName = value; }
        }
    }
}
