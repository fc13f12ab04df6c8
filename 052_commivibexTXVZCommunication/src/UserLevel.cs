/*
 * Lists a user's access levels on a camera; XmlSerializer reads these by member name when parsing
 * the camera list, so renaming breaks parsing.
 */
namespace com.mivibex.TXVZCommunication
{
    /// <summary>
    /// User authentication level
    /// </summary>
    public enum UserLevel
    {
        NO_ACCESS = 0,
        VIEWER = 1,
        PTZ_VIEWER = 2,
        GUARD = 3,
        OPERATOR = 4,
        LOCKOUT_OPERATOR = 5,
        ADMIN = 6
    };
}
