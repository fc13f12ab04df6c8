/*
 * Declares the enums and delegates for a video control, and the event data that
 * ContextMenuClickEventHandler passes to its handlers: which kind of video request was made and
 * for which node.
 */
using System;
using System.Windows.Forms;

namespace Mivibex.Controls
{
    public delegate void ContextMenuClickEventHandler(object sender,VideoControlEventArgs e);

    public enum CameraAlarmMode
    {
        Off, On
    }

    public enum CameraRecordingStatus
    {
        Off, On, MotionBased, ContinuousMotionBased
    }

    public enum CameraType
    {
        Fixed, PTZ, FishEye
    }

    public enum VideoRequest
    {
        Monitor,PlayLast3Minutes,PlayFromTime, PlayLast1Hour
    }

    public delegate void TreeView_GiveFeedbackEventHandler(
                              object sender, GiveFeedbackEventArgs e);
  
    public class VideoControlEventArgs : EventArgs
    {
        /// <summary>
        /// Stays Monitor unless the raiser assigns another request.
        /// </summary>
        public VideoRequest VideoRequestType = VideoRequest.Monitor;
        /// <summary>
        /// Starts as null, so handlers should check it before use.
        /// </summary>
        public NodeInfo RequestedVideo = null;
    }
}
