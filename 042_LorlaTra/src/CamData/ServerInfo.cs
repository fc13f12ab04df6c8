/*
 * Describes one server: name, IP, MAC, type, firmware, login details, connection flags, and a
 * Hashtable of its devices keyed by Int16 index with a running count. AddDevice inserts into the
 * table and increments the count, while setTotalDevices and setDevices replace either one on its
 * own, so callers keep the two consistent. Serialization carries the identity, login and
 * connection fields, the count and the whole table. The display index and firmware version are not
 * written and come back as defaults.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;

namespace LorlaTra.CamData
{
    [Serializable()]
    public class ServerInfo : ISerializable
    {
        /// <summary>
        /// Display index; not serialized.
        /// </summary>
        private Int16 siIndex;

        private string strServerName;
        private string strServerIP;
        private string strServerMac;
        private ServerType enumServerType;
        private string strFirmwareVersion;

        private bool bIsRemote;
        private string sUsername;
        /// <summary>
        /// The password is kept as given and written into the serialized data along with the
        /// username.
        /// </summary>
        private string sPassword;
        private bool bLoggedIn;
        private bool bConnected;

        /// <summary>
        /// Count kept by AddDevice or set directly; it can differ from htDevices.Count.
        /// </summary>
        private int iTotalDevices;
        /// <summary>
        /// Keys are boxed Int16 values, so lookups must also use Int16: a boxed int with the same
        /// number is a different key.
        /// </summary>
        private Hashtable htDevices;

        /// <summary>
        /// Only this constructor creates an empty table; the deserialization constructor takes the
        /// table from the stream.
        /// </summary>
        public ServerInfo()
        {
            htDevices = new Hashtable();
        }

        /// <summary>
        /// The keys "TotalCameras" and "Cameras" hold the count and table for devices of any type,
        /// not only cameras.
        /// </summary>
        public ServerInfo(SerializationInfo info, StreamingContext ctxt)
        {
            this.strServerName = (String)info.GetValue("serverName", typeof(String));
            this.strServerIP = (String)info.GetValue("serverIP", typeof(String));
            this.strServerMac = (String)info.GetValue("serverMac", typeof(String));
            this.enumServerType = (ServerType)info.GetValue("serverType", typeof(ServerType));
            this.bIsRemote = (bool)info.GetValue("IsRemote", typeof(bool));
            this.sUsername = (String)info.GetValue("Username", typeof(String));
            this.sPassword = (String)info.GetValue("Password", typeof(String));
            this.bLoggedIn = (bool)info.GetValue("LoggedIn", typeof(bool));
            this.bConnected = (bool)info.GetValue("Connected", typeof(bool));
            this.iTotalDevices = (int)info.GetValue("TotalCameras", typeof(int));
            this.htDevices = (Hashtable)info.GetValue("Cameras", typeof(Hashtable));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("serverName", strServerName);
            info.AddValue("serverIP", strServerIP);
            info.AddValue("serverMac", strServerMac);
            info.AddValue("serverType", enumServerType);
            info.AddValue("IsRemote", bIsRemote);
            info.AddValue("Username", sUsername);
            info.AddValue("Password", sPassword);
            info.AddValue("LoggedIn", bLoggedIn);
            info.AddValue("Connected", bConnected);
            info.AddValue("TotalCameras", iTotalDevices);
            info.AddValue("Cameras", htDevices);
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

        public string ZERVER_FIRMWARE
        {
            get
            {
                return strFirmwareVersion;
            }
            set
            {
                strFirmwareVersion = value;
            }
        }

        /// <summary>
        /// Does nothing when the table is null. A duplicate index makes Hashtable.Add throw before
        /// the increment, so the count is left unchanged.
        /// </summary>
        public void AddDevice(Int16 psiDeviceIndex, DeviceInfo pobjDevice)
        {
            if (htDevices != null)
            {
                htDevices.Add(psiDeviceIndex, pobjDevice);
                iTotalDevices++;
            }
        }

        public string getServerName()
        {
            return strServerName;
        }

        public string getServerIP()
        {
            return strServerIP;
        }

        public string getServerMac()
        {
            return strServerMac;
        }

        public ServerType getServerType()
        {
            return enumServerType;
        }

        public bool getIsRemote()
        {
            return bIsRemote;
        }

        public string getUsername()
        {
            return sUsername;
        }

        public string getPassword()
        {
            return sPassword;
        }

        public bool getLoggedIn()
        {
            return bLoggedIn;
        }

        public bool getConnected()
        {
            return bConnected;
        }

        public int getTotalDevices()
        {
            return iTotalDevices;
        }

        public Hashtable getDevices()
        {
            return htDevices;
        }

        public void setServerName(string psServerName)
        {
            strServerName = psServerName;
        }

        public void setServerIP(string psServerIP)
        {
            strServerIP = psServerIP;
        }

        public void setServerMac(string psServerMac)
        {
            strServerMac = psServerMac;
        }

        public void setServerType(ServerType pEnumServerType)
        {
            enumServerType = pEnumServerType;
        }

        public void setIsRemote(bool pbIsRemote)
        {
            bIsRemote = pbIsRemote;
        }

        public void setUsername(string psUsername)
        {
            sUsername = psUsername;
        }

        public void setPassword(string psPassword)
        {
            sPassword = psPassword;
        }

        public void setLoggedIn(bool pbLoggedIn)
        {
            bLoggedIn = pbLoggedIn;
        }

        public void setConnected(bool pbConnected)
        {
            bConnected = pbConnected;
        }

        public void setTotalDevices(int piTotalDevices)
        {
            iTotalDevices = piTotalDevices;
        }

        /// <summary>
        /// Replaces the table without touching iTotalDevices; passing null makes later AddDevice
        /// calls do nothing.
        /// </summary>
        public void setDevices(Hashtable palDevices)
        {
            htDevices = palDevices;
        }

        /// <summary>
        /// Returns null when no device has that index. The cast throws InvalidCastException if the
        /// entry is another device type, such as a DoorReaderInfo.
        /// </summary>
        public CameraInfo getCamera(Int16 psiCamIndex)
        {
            return (CameraInfo)htDevices[psiCamIndex];
        }
    }
}
