/*
 * Holds one stored preset for a camera, identified by server IP, camera name, camera index and
 * preset number, together with one of two view descriptions: a digital-zoom rectangle with control
 * size and TNMark corners, or fisheye mode, pan, tilt and zoom. Each constructor fills the
 * identity fields and one of the two groups; fields it does not set keep their defaults (null or
 * 0).
 */
namespace com.mivibex.SoldeRen
{
    class DigitalPreset
    {
        internal string mstrDigPreZerverIp;
        internal string mstrCameraName;
        internal int miCamIndex;
        internal int miPreset;
        internal float mfDigPreDZoomValue;
        internal float mfDigPreZoomRectWidth;
        internal float mfDigPreZoomRectHeight;
        internal float mfDigPreZoomRectTLX;
        internal float mfDigPreZoomRectTLY;
        /// <summary>
        /// Control width and height are stored next to the zoom rectangle and TNMark corners, and
        /// only the rectangle constructor sets them.
        /// </summary>
        internal float mfCtrlWidth;
        internal float mfCtrlHeight;
        internal float mfDigPreTNMarkTLX;
        internal float mfDigPreTNMarkTLY;
        internal float mfDigPreTNMarkBRX;
        internal float mfDigPreTNMarkBRY;
        /// <summary>
        /// Fisheye fields are set only by the fisheye constructor.
        /// </summary>
        internal int miFisheyeMode;
        internal float mfFisheyePan;
        internal float mfFisheyeTilt;
        internal float mfFisheyeZoom;

        /// <summary>
        /// Leaves every field null or 0, so callers must assign the internal fields directly.
        /// </summary>
        public DigitalPreset()
        {
        }
        public DigitalPreset(string pstrZerverIp, string pstrCamName, int piCamIndex, int piPreset, float pfWidth, float pfHeight, float pfDZoomValue, float pfZoomRectWidth, float pfZoomRectHeight,
            float pfZoomRectTLX, float pfZoomRectTLY, float pfTNMarkTLX, float pfTNMarkTLY, float pfTNMarkBRX, float pfTNMarkBRY)
        {
            mstrDigPreZerverIp = pstrZerverIp;
            mstrCameraName = pstrCamName;
            miCamIndex = piCamIndex;            
            miPreset = piPreset;
            // Control width and height come before the zoom value in the parameter list, even
            // though they are assigned after it here.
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

        /// <summary>
        /// Leaves the digital-zoom, rectangle, control-size and TNMark fields at 0.
        /// </summary>
        public DigitalPreset(string pstrZerverIp, string pstrCamName, int piCamIndex, int piPreset, int piFishEyeMode, float pfFishEyePan, float pfFishEyeTilt, float pfFishEyeZoom)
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
    }
}
