/*
 * Serializable state object passed as the tag of an asynchronous UPnP call. It records which
 * device IP the call went to, so the callback can report it.
 */
using System;
using Intel.UPNP;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class AsyncCallbackData
    {
        private string _deviceIP;

        public AsyncCallbackData(string ip_addr)
        {
            deviceIP = ip_addr;
        }

        public string deviceIP
        {
            get { return _deviceIP; }
            set { _deviceIP = value; }
        }

    }
}
