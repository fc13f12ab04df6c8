/*
 * Two-state result of a UPnP invoke, used to decide whether door reader lookup is retried.
 */
namespace com.mivibex.BeltaLin
{
    public enum Enum_UPnP_INVOKE_STATUS
    {
        SUCCESS,
        FAILURE,

    }
}
