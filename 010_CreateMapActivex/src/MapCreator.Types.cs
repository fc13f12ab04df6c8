/*
 * Holds the map control's shared types: a static image-library setting and data paths, a splitter
 * handler that reports two layout values as a map event, the event and access-control command
 * enums, the callback delegate signatures, and an event-args class that pairs a door command with
 * its reader info. The splitter handler is the only shown code that raises a map event.
 */
using System;
using System.Windows.Forms;
using System.Resources;


using LorlaTra;
using static PelneMex.CommonLib;

namespace CreateMapActivex
{
    public partial class MapCreator : UserControl
    {
        private static EImageLib mImageLib = EImageLib.Lib1;

        internal static string AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
        /// <summary>
        /// Static fields initialize in textual order, so AppDataPath must stay above this line; if
        /// it moved below, it would still be null here and the path would become relative.
        /// </summary>
        internal static string AppStartupPath = AppDataPath + @"\Contoso Vision\" + Application.ProductName;

        private void splitterTreeVwToolBx_SplitterMoved(object sender, SplitterEventArgs e)
        {
            // Receivers read index 0 as SplitterTreeVwY and index 1 as SplitterTreeVwToolboxY, so
            // this order is part of the event's contract.
            int[] aValue = new int[2];
            aValue[0] = this.SplitterTreeVwY;
            aValue[1] = this.SplitterTreeVwToolboxY;

            this.OnMapEvent_Invoked(EnumMapEvent.SplitterTreeVwToolboxMoved, aValue);
        }
    }

    public delegate void AckAlertClickedHandler(object sender);
    public delegate void CameraDblClickedHandler(object sender, EventArgs e);
    public enum EImageLib
    {
        Lib1 = 0,
        Lib2
    }
    
    /// <summary>
    /// Values count from 0 in declaration order, so inserting a member shifts the numbers of those
    /// after it.
    /// </summary>
    public enum EnumMapEvent
    {
        SplitterTreeVwPicMoved = 0,
        SplitterTreeVwMoved,
        SplitterTreeVwToolboxMoved,
    }

    /// <summary>
    /// NONE is 0, so an unassigned command field of this enum reads as NONE.
    /// </summary>
    public enum Enum_Access_Control_Cmds
    {
        NONE = 0,
        OPEN_DOOR,
        OPEN_DOOR_STEADY,
        CLOSE_DOOR,
        RESET_DOOR,
        OPEN_ALL_DOORS,
        OPEN_ALL_DOORS_STEADY,
        CLOSE_ALL_DOORS,
        RESET_ALL_DOORS,
        ASSOCIATE_CAMS,
        REFRESH_CONNECTION
    }
    public delegate void LargeVideoClickedHandler(string pstrIPAddr, short siCamIndex, string pstrCameraName, string pstrCameraBrand, string pstrServerName, int piFrameRate, bool pbPTZ, string pstrUserName, string pstrPassword, bool pbMegaPixelCam, int iFishEyeCam, VideoCodec Codec);
    public delegate void ListCameraMapsClickedHandler(object sender);
    public delegate bool LoadCameraClickedHandler();
    public delegate void LoadMapClickedHandler();
    /// <summary>
    /// The value's type depends on the event; for SplitterTreeVwToolboxMoved it is the two-element
    /// int array built above.
    /// </summary>
    public delegate void MapEventHandler(EnumMapEvent mapEvent, object value);
    public delegate void MonitorCameraClickedHandler(string pstrIPAddr, short siCamIndex, string pstrCameraName, string pstrCameraBrand, int piFrameRate, bool pbPTZ, string pstrUserName, string pstrPassword, bool pbMegaPixelCam, int iFishEyeCam);
    public delegate void MonitorModeCheckedHandler(bool bMonMode);
    public delegate void NewMapClickedHandler();
    public delegate void PlayLiveVideoClickedHandler(object sender);
    public delegate void SaveMapClickedHandler();
    public delegate void SpotWindowFullScreenClickedHandler(string pstrIPAddr, short siCamIndex, string pstrCameraName, string pstrCameraBrand, int piFrameRate, bool pbPTZ, string psServerName, string pstrUserName, string pstrPassword, bool pbMegaPixelCam, int iFishEyeCam);
    public delegate void TreeLiveVideoClickedHandler(object sender);
    public delegate void ZoomInClickedHandler();
    public delegate void ZoomOutClickedHandler();
    public delegate void picMapClickedHandler();
    public delegate void picMapDragDropHandler();
    public delegate void picMapDragEnterHandler();
    public delegate void treeCamItemDragHandler();
    public delegate void treeMapListSelectedHandler (string MapId);

    /// <summary>
    /// Its fields are public and writable, so any handler can change the command or reader info
    /// after construction.
    /// </summary>
    public class AccessControlCommandEventArgs : EventArgs
    {
        public Enum_Access_Control_Cmds access_cmd;
        public LorlaTra.CamData.DoorReaderInfo doorReaderInfo;

        public AccessControlCommandEventArgs(Enum_Access_Control_Cmds cmd, LorlaTra.CamData.DoorReaderInfo info)
        {
            this.access_cmd = cmd;
            this.doorReaderInfo = info;
        }
    }
}
