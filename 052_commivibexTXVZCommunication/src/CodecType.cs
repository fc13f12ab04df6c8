namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// The video codec type
    /// </summary>
    public enum CodecType
    {
        /// <summary>
        /// Values start at 1, so a zero from the server matches no named codec.
        /// </summary>
        mjpeg = 1,
        mpeg4 = 2,
        acc = 3,
        h264 = 4
    }
}
