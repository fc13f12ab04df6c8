/*
 * Serializable message sent to the access manager. It names a device, channel, door unit and door
 * reader, together with login credentials. MsgType selects the kind of request. All addressing
 * values are kept as strings, so any numeric parsing is left to the receiver.
 */
using System;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class AccessMgrMsg
    {
        private short _msgType;
        private string _deviceIP;
        private string _channelNum;
        private string _doorUnitNum;
        private string _doorReaderIndex;
        private string _username;
        private string _password;

        public short MsgType
        {
            get { return _msgType; }
            set { _msgType = value; }
        }
        public string DeviceIP
        {
            get { return _deviceIP; }
            set { _deviceIP = value; }
        }

        public string ChannelNum
        {
            get { return _channelNum; }
            set { _channelNum = value; }
        }

        public string DoorUnitNum
        {
            get { return _doorUnitNum; }
            set { _doorUnitNum = value; }
        }

        public string DoorReaderIndex
        {
            get { return _doorReaderIndex; }
            set { _doorReaderIndex = value; }
        }

        public string UserName
        {
            get { return _username; }
            set { _username = value; }
        }
        public string Password
        {
            get { return _password; }
            set { _password = value; }
        }



    }
}
