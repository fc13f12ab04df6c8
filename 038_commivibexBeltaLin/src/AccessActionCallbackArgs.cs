/*
 * Holds the result of an asynchronous access-control action on a device: which service ran it, the
 * channel, door unit and door it targeted, the returned text, any UPnP invoke exception, and the
 * action type. The device IP is taken from the AsyncCallbackData object that was passed as the
 * call's tag, so the originating device can be identified when the callback fires.
 */
using System;
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    public class AccessActionCallbackArgs : EventArgs
    {
        private CpAccessControl _service;
        private string _channelNumber;
        private string _doorUnitNumber;
        private string _doorNumber;
        private string _returnVal;
        private UPnPInvokeException _ex;
        private MiviBexAccessCtrlManager.Enum_AccessActions _actionType;
        private string _deviceIP;

        /// <summary>
        /// The tag must be an AsyncCallbackData. Any other type throws InvalidCastException, and a
        /// null tag throws NullReferenceException before deviceIP is set.
        /// </summary>
        public AccessActionCallbackArgs(CpAccessControl sender, string channelNum, string doorUnitNum, string doorNum, string returnValue, UPnPInvokeException e, MiviBexAccessCtrlManager.Enum_AccessActions action, Object _Tag)
        {
            service = sender;
            channelNumber = channelNum;
            doorUnitNumber = doorUnitNum;
            doorNumber = doorNum;
            returnVal = returnValue;
            ex = e;
            actionType = action;
            deviceIP = ((AsyncCallbackData)_Tag).deviceIP ;
        }
        public CpAccessControl service
        {
            get { return _service; }
            set { _service = value; }
        }
        public string channelNumber
        {
            get { return _channelNumber; }
            set { _channelNumber = value; }
        }
        public string doorUnitNumber
        {
            get { return _doorUnitNumber; }
            set { _doorUnitNumber = value; }
        }
        public string doorNumber
        {
            get { return _doorNumber; }
            set { _doorNumber = value; }
        }
        public string returnVal
        {
            get { return _returnVal; }
            set { _returnVal = value; }
        }
        /// <summary>
        /// Set when the invoke failed. In that case returnVal may not hold a usable result.
        /// </summary>
        public UPnPInvokeException ex
        {
            get { return _ex; }
            set { _ex = value; }
        }
        public MiviBexAccessCtrlManager.Enum_AccessActions actionType
        {
            get { return _actionType; }
            set { _actionType = value; }
        }
        public string deviceIP
        {
            get { return _deviceIP; }
            set { _deviceIP = value; }
        }

    }
}
