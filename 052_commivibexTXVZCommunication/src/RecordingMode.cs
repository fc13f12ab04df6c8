namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// enum RecordingMode object
    /// </summary>
    public enum RecordingMode 
    {
        /// <summary>
        /// These codes are read from the server as sent, so renumbering breaks parsing.
        /// </summary>
        OFF = 0, 
        ALWAYS = 1,
        NORMAL_OFF_ALARM_ON = 2,
        ALWAYS_ALARM_ON = 3
    };
}
