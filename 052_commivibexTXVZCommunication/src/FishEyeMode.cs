namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// Fisheye type configuration for each camera
    /// </summary>
    public enum FishEyeMode
    {
        /// <summary>
        /// Zero is the field default used when the server omits fisheye data.
        /// </summary>
        NO_FISHEYE = 0,
        FISHEYE_HORIZONTAL = 1,
        FISHEYE_DOME = 2
    }
}
