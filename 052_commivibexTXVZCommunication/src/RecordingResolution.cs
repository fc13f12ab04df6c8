namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// enum RecordingResolution - recording resolution of a camera
    /// </summary>
    public enum RecordingResolution
    {
        /// <summary>
        /// Numbering follows the server's codes; keep these values if adding resolutions.
        /// </summary>
        QCIF = 0,
        CIF = 1,
        FOURCIF = 2
    }
}
