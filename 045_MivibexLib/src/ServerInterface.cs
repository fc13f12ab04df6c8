/*
 * Declares the message and command enums and the server-manager contract, with enumMsgType tagging
 * each message passed through MessageArrivedHandler.
 */
using System;

namespace Mivibex.Lib
{
    public enum enumMsgType
    {
        String,
        DeviceAlert,
        AckDeviceAlert,
        APP_DATA,
        NET_ERROR,
        APP_ERROR
    }

    public enum enumCmd
    {
        OpenDoor,
        OpenAllDoor,
    }

    /// <summary>
    /// Type accompanies the untyped Msg so a receiver can tell which kind of message arrived.
    /// </summary>
    public delegate void MessageArrivedHandler(enumMsgType Type, Object Msg);

    public interface IServerManager
    {
        event MessageArrivedHandler MessageArrived;
        void BroadCastMsg(Object sender, Object msg);
        void sendMsgToServer(Object msg);
        void init(Object data);
        void initAccessMgr(Object data);
        void close();
    }

}
