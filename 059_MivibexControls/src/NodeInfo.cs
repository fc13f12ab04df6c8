/*
 * Holds the data for one tree node as public fields with defaults: name, tag, camera settings,
 * indexes, and a table of child nodes that can nest further NodeInfo-style entries.
 */
using System;
using System.Collections;

namespace Mivibex.Controls
{
    public class NodeInfo
    {
        public string Name = string.Empty;
        public string Tag = string.Empty;
        public CameraRecordingStatus RecordingStatus = CameraRecordingStatus.Off;
        public CameraType CamType = CameraType.Fixed;
        public CameraAlarmMode AlarmMode = CameraAlarmMode.Off;
        public int CamIndex = -1;
        public System.String IPAddress = string.Empty;
        public int ImageIndex = -1;
        public Boolean IsCamera = false;
        /// <summary>
        /// Each instance starts with its own empty table, so children added to one node are not
        /// shared with another.
        /// </summary>
        public Hashtable ChildNodes = new Hashtable();
    }
}
