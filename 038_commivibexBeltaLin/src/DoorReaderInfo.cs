/*
 * Serializable snapshot of one door reader: its device IP, index, name, status and mode.
 */
using System;
using LorlaTra.CamData;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class DoorReaderInfo
    {
        private string _deviceIP;
        private int _index;
        private string _name;
        private string _status;
        private DoorReaderMode _mode;
        
        public string deviceIP 
        {
            get { return _deviceIP; }
            set { _deviceIP = value; }
        }
        /// <summary>
        /// For model 200 this is the reader's slot position, 0 to 7. For model 400 it is the
        /// absolute index derived from the door unit.
        /// </summary>
        public int index
        {
            get { return _index; }
            set { _index = value; }
        }
        public string name 
        {
            get { return _name; }
            set { _name = value; }
        }
        /// <summary>
        /// Filled only for model 200 readers. The model 400 parser leaves it null.
        /// </summary>
        public string status 
        {
            get { return _status; }
            set { _status = value; }
        }
        public DoorReaderMode mode 
        {
            get { return _mode; }
            set { _mode = value; }
        }
    }
}
