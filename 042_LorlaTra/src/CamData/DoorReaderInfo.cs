/*
 * Door reader variant of DeviceInfo that adds an index, a mode and a state, all Int16.
 * Serialization writes controller IP, name, ID, index and coordinates under door-reader specific
 * keys, and the deserialization constructor reads those same six. Mode, state, lock flag and site
 * name are not carried through serialization.
 */
using System;
using System.Runtime.Serialization;

namespace LorlaTra.CamData
{
    [Serializable()]
    public class DoorReaderInfo : DeviceInfo
    {
        private Int16 iDoorReaderIndex;
        private Int16 _doorReaderMode;
        private Int16 _doorReaderState;
        

        /// <summary>
        /// Reports DoorReader regardless of enumDevice.
        /// </summary>
        public override DeviceType GetDeviceType()
        {
            return DeviceType.DoorReader;
        }

        public DoorReaderInfo()
        {
        }

        /// <summary>
        /// Copies the shared fields and the reader index from another reader; mode, state and the
        /// lock flag keep their defaults.
        /// </summary>
        public DoorReaderInfo(DoorReaderInfo objCamera)
        {
            this.strControllerIP = objCamera.strControllerIP;
            this.strDeviceName = objCamera.strDeviceName;
            this.strDeviceId = objCamera.strDeviceId;
            this.enumDevice = DeviceType.Camera;
            this.iDoorReaderIndex = objCamera.iDoorReaderIndex;
            this.iLocX = objCamera.iLocX;
            this.iLocY = objCamera.iLocY;
            this.strSiteName = objCamera.strSiteName;
        }

        public Int16 doorReaderMode
        {
            get { return _doorReaderMode; }
            set { _doorReaderMode = value; }
        }

        public Int16 doorReaderState
        {
            get { return _doorReaderState; }
            set { _doorReaderState = value; }
        }

        /// <summary>
        /// The formatter uses this when deserializing. It runs the base parameterless constructor,
        /// so the generic DeviceInfo keys are not read.
        /// </summary>
        public DoorReaderInfo(SerializationInfo info, StreamingContext ctxt)
        {
            this.strControllerIP = (String)info.GetValue("masterControllerIp", typeof(String));
            this.strDeviceName = (String)info.GetValue("doorReaderName", typeof(String));
            this.strDeviceId = (String)info.GetValue("doorReaderId", typeof(String));
            this.iDoorReaderIndex = (Int16)info.GetValue("doorReaderIndex", typeof(Int16));
            this.iLocX = (int)info.GetValue("X", typeof(int));
            this.iLocY = (int)info.GetValue("Y", typeof(int));
        }

        /// <summary>
        /// Keys must stay in step with the constructor above; X and Y go through the base
        /// properties backed by iLocX and iLocY.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext ctxt)
        {
            info.AddValue("masterControllerIp", strControllerIP);
            info.AddValue("doorReaderName", strDeviceName);
            info.AddValue("doorReaderId", strDeviceId);
            info.AddValue("doorReaderIndex", iDoorReaderIndex);
            info.AddValue("X", X);
            info.AddValue("Y", Y);
        }

        public Int16 doorReaderIndex
        {
            get
            { 
                return iDoorReaderIndex;
            }
            set
            {
                iDoorReaderIndex = value;
            }
        }
        
        public override string getDeviceId()
        {
            return strDeviceId;
        }
    }
}
