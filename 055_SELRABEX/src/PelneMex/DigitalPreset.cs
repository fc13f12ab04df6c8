/*
 * Holds the saved state of one camera preset as plain fields, in one of two forms: a digital zoom
 * rectangle together with the size of the control it was drawn in and a thumbnail mark rectangle,
 * or a fisheye mode with pan, tilt and zoom. Each constructor fills only its own group of fields,
 * so fields outside that group keep their defaults of null or zero. The shared identity fields tie
 * a preset to a server address, camera name, camera index and preset number.
 */
namespace PelneMex
{
    /// <summary>
    /// Digital PTZ preset类，里面将包含有digital ptz preset的默认数据
    /// </summary>
    public class DigitalPreset
    {
        public string mstrDigPreZerverIp; //action video zerverip
        internal string mstrCameraName;
        internal int miCamIndex; //摄像头索引号，通过该索引号，我们能够查找到该摄像头相应的信息
        internal int miPreset;
        public float mfDigPreDZoomValue; //记载着dvideo control digital zoom value，DigitalZoomBtnValue
        public float mfDigPreZoomRectWidth;
        public float mfDigPreZoomRectHeight;
        //这4数据包含上述矩形的信息
        public float mfDigPreZoomRectTLX;
        public float mfDigPreZoomRectTLY;
        //以上属性都是context条件下，以下属性是控件信息
        public float mfCtrlWidth; //能记载着出现digital ptz preset的控件的宽度，高度
        public float mfCtrlHeight;
        /// <summary>
        /// The thumbnail mark is stored as two opposite corners rather than as a corner plus a
        /// size, as the zoom rectangle is.
        /// </summary>
        public float mfDigPreTNMarkTLX; //TNMarkTopLeft
        public float mfDigPreTNMarkTLY;
        public float mfDigPreTNMarkBRX; //TNMarkBottomRight
        public float mfDigPreTNMarkBRY;

        #region new added fisheye preset
        public int miFisheyeMode;
        public float mfFisheyePan;
        public float mfFisheyeTilt;
        public float mfFisheyeZoom;
        #endregion
        public DigitalPreset()
        { }
        /// <summary>
        /// pfWidth and pfHeight are the control's size and go into mfCtrlWidth and mfCtrlHeight,
        /// not into the zoom rectangle, whose size comes from pfZoomRectWidth and pfZoomRectHeight;
        /// the fisheye fields stay zero.
        /// </summary>
        public DigitalPreset(string pstrZerverIp, string pstrCamName, int piCamIndex, int piPreset, 
                             float pfWidth, float pfHeight, float pfDZoomValue, float pfZoomRectWidth,
                             float pfZoomRectHeight, float pfZoomRectTLX, float pfZoomRectTLY, 
                             float pfTNMarkTLX, float pfTNMarkTLY, float pfTNMarkBRX, float pfTNMarkBRY)
        {
            mstrDigPreZerverIp = pstrZerverIp;
            mstrCameraName = pstrCamName;
            miCamIndex = piCamIndex;
            miPreset = piPreset;
            mfCtrlWidth = pfWidth;
            mfCtrlHeight = pfHeight;
            mfDigPreDZoomValue = pfDZoomValue;
            mfDigPreZoomRectWidth = pfZoomRectWidth;
            mfDigPreZoomRectHeight = pfZoomRectHeight;
            mfDigPreZoomRectTLX = pfZoomRectTLX;
            mfDigPreZoomRectTLY = pfZoomRectTLY;
            mfDigPreTNMarkTLX = pfTNMarkTLX;
            mfDigPreTNMarkTLY = pfTNMarkTLY;
            mfDigPreTNMarkBRX = pfTNMarkBRX;
            mfDigPreTNMarkBRY = pfTNMarkBRY;
        }

        #region new added fisheye preset
        /// <summary>
        /// Builds a fisheye preset, leaving the zoom rectangle, control size and thumbnail mark
        /// fields at zero.
        /// </summary>
        public DigitalPreset(string pstrZerverIp, string pstrCamName, int piCamIndex, int piPreset,
                             int piFishEyeMode, float pfFishEyePan, float pfFishEyeTilt, float pfFishEyeZoom)
        {
            mstrDigPreZerverIp = pstrZerverIp;
            mstrCameraName = pstrCamName;
            miCamIndex = piCamIndex;
            miPreset = piPreset;
            miFisheyeMode = piFishEyeMode;
            mfFisheyePan = pfFishEyePan;
            mfFisheyeTilt = pfFishEyeTilt;
            mfFisheyeZoom = pfFishEyeZoom;
        }
        #endregion

        /// <summary>
        /// Sets only the control size, leaving the identity, zoom and fisheye fields at their
        /// defaults.
        /// </summary>
        public DigitalPreset(float pfWidth, float pfHeight)
        {
            mfCtrlWidth = pfWidth;
            mfCtrlHeight = pfHeight;
        }
    }//class DigitalPreset

}//namespace PelneMex
