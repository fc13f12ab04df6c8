namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// IP camera or encoder determines which type of value is expected
    /// from, for example, the camToggle.cgi call
    /// </summary>
    public enum IPCamOrEncoder
    {
        /// <summary>
        /// Numeric values are fixed because the server sends and expects these exact codes.
        /// </summary>
        IP_CAM = 0,
        ENCODER = 1
    }
}
