/*
 * Describes the outcome of an access command sent to a door reader. The constructor stores the
 * device IP, door index and action type. The caller then calls interpretCmdStatus to turn the
 * device's raw reply into ReturnVal and CmdStatus, and can call setReaderNum to replace the door
 * index with an absolute reader index.
 */
using System;
using System.Linq;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class AccessCommandEventArgs : EventArgs
    {
        private string _deviceIP;
        /// <summary>
        /// Index of the door, or -1 when no door number was given.
        /// </summary>
        private short _doorIndex;

        private bool _returnVal;
        private string _cmdStatus;
        private DateTime _dtAccessAction;

        private MiviBexAccessCtrlManager.Enum_AccessActions _access_cmd_type;

        public AccessCommandEventArgs(string device_IP_addr, string doorNumber, string cmdReturnVal, MiviBexAccessCtrlManager.Enum_AccessActions type)
        {
            _deviceIP = device_IP_addr;
            // A non-null door number must parse as a 16-bit integer. Convert.ToInt16 throws
            // FormatException on text such as "A1" and OverflowException beyond 32767.
            // cmdReturnVal is not stored here, so ReturnVal and CmdStatus stay at false and null
            // until interpretCmdStatus runs.
            if (doorNumber == null)
                _doorIndex = (short)-1;
            else
                _doorIndex = Convert.ToInt16(doorNumber);

            _access_cmd_type = type;
        }


        public string DeviceIP
        {
            get { return _deviceIP;  }
            set { _deviceIP = value; }
        }

        public short DoorIndex
        {
            get { return _doorIndex; }
            set { _doorIndex = value; }
        }

        public bool ReturnVal
        {
            get { return _returnVal; }
            set { _returnVal = value; }
        }

        public string CmdStatus
        {
            // Read-only. Filled only by interpretCmdStatus.
            get { return _cmdStatus; }
        }

        public MiviBexAccessCtrlManager.Enum_AccessActions Access_cmd_type
        {
            get { return _access_cmd_type; }
            set { _access_cmd_type = value; }
        }

        public DateTime dtAccessAction
        {
            get { return _dtAccessAction; }
            set { _dtAccessAction = value; }
        }

        /// <summary>
        /// The boolean words are checked before the status markers. For example, " True " gives
        /// ReturnVal true and a fixed success message. Any other text succeeds only if its
        /// upper-cased form contains one of the two manager constants, and the trimmed raw reply is
        /// kept as CmdStatus. A null argument throws on Trim.
        /// </summary>
        public void interpretCmdStatus(string strCmdStatus)
        {
            string cmdBeingChecked = strCmdStatus.Trim().ToUpper(); // for mivibex 400 reader
            if (strCmdStatus.Trim().ToLower().Equals(Boolean.TrueString.ToLower())) // for mivibex 200 reader
            {
                _returnVal = true;
                _cmdStatus = "Command successfully completed";
            }
            else if (strCmdStatus.Trim().ToLower().Equals(Boolean.FalseString.ToLower())) // for mivibex 200 reader
            {
                _returnVal = false;
                _cmdStatus = "Command failed";
            }



            else if (cmdBeingChecked.Contains(MiviBexAccessCtrlManager.ACCESS_CMD_OK) || cmdBeingChecked.Contains(MiviBexAccessCtrlManager.DOOR_OPEN_OK)) // for mivibex 400 reader
            {
                _returnVal = true;
                _cmdStatus = strCmdStatus.Trim();
            }
            else
            {
                _returnVal = false;
                _cmdStatus = strCmdStatus.Trim();
            }

            
        }

        /// <summary>
        /// Both values must be non-empty, otherwise DoorIndex is left unchanged. The unit and
        /// relative reader numbers are parsed as Int32, mapped to an absolute index, and then
        /// narrowed to short, which throws if the result is outside the short range.
        /// </summary>
        public void setReaderNum(string doorUnitNum, string relReaderNum)
        {
            if (string.IsNullOrEmpty(doorUnitNum).Equals(false) && string.IsNullOrEmpty(relReaderNum).Equals(false))
            {
                _doorIndex = Convert.ToInt16(MiviBexAccessCtrlManager.getAbsDoorReaderIndex(Convert.ToInt32(doorUnitNum), Convert.ToInt32(relReaderNum)));
            }
        }
    }
}
