/*
 * Wraps one UPnPService for access-control clients and turns its subscription results into events
 * on this wrapper. The constructor hooks the service's OnSubscribe to _subscribe_sink, which
 * forwards the result to OnSubscribe handlers, and Dispose removes that hook. A synchronized table
 * keeps string values per thread, keyed by thread and enum type name.
 */
using System;
using Intel.UPNP;
using System.Collections;

namespace com.mivibex.BeltaLin
{
    public abstract class CpAccessControl
    {
        public delegate void SubscribeHandler(CpAccessControl sender, bool Success);
        public delegate void UnsubscribeHandler(CpAccessControl sender);
        public event UnsubscribeHandler OnUnsubscribe
        {
        // Synchronized locks on this instance, so concurrent add and remove calls on one object
        // run one at a time.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { unsubscribe_sink += value; }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { unsubscribe_sink -= value; }
        }

        public event SubscribeHandler OnSubscribe
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { subscribe_sink += value; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { subscribe_sink -= value; }
        }


        private SubscribeHandler subscribe_sink;
        private UnsubscribeHandler unsubscribe_sink;
        internal UPnPService _S;
        /// <summary>
        /// Keys have the form "threadhash:EnumType", so each thread sees only the values it stored
        /// itself.
        /// </summary>
        protected Hashtable UnspecifiedTable = Hashtable.Synchronized(new Hashtable());

        public CpAccessControl(UPnPService s)
        {
            _S = s;
            _S.OnSubscribe += new UPnPService.UPnPEventSubscribeHandler(_subscribe_sink);
        }
        public virtual void Dispose()
        {
            // A new delegate still removes the one added in the constructor, because delegates
            // with the same target and method compare equal.
            _S.OnSubscribe -= new UPnPService.UPnPEventSubscribeHandler(_subscribe_sink);
            subscribe_sink = null;
        }        
        public void SetUnspecifiedValue(string EnumType, string val)
        {
            // For example, a thread whose hash code is 12 storing a value for "Mode" uses the key
            // "12:Mode". Another thread reading "Mode" gets "" instead.
            string key = System.Threading.Thread.CurrentThread.GetHashCode().ToString() + ":" + EnumType;
            UnspecifiedTable[key] = val;
        }
        public string GetUnspecifiedValue(string EnumType)
        {
            
            string key = System.Threading.Thread.CurrentThread.GetHashCode().ToString() + ":" + EnumType;
            // A missing key yields an empty string, while a key stored with a null value returns
            // null.
            if (!UnspecifiedTable.ContainsKey(key)) { return(""); }
            string s = (string)UnspecifiedTable[key];
            return (s);

        }
        public double VERSION
        {
         // The version string is parsed with the current culture, and a string that is not a
         // number throws FormatException.
         get { return(double.Parse(_S.Version)); }
        }
        
        public UPnPService GetUPnPService() { return (_S); }
        public void _subscribe(int Timeout)
        {
            // No per-call callback is given here, so any result is seen through the OnSubscribe
            // hook set in the constructor.
            _S.Subscribe(Timeout, null);
        }
        public void _unsubscribe()
        {
            _S.UnSubscribe(null);
        }

        protected void _subscribe_sink(UPnPService sender, bool OK)
        {
            // The null check covers the case where no handler was added or Dispose has cleared
            // them.
            if (subscribe_sink != null) { subscribe_sink(this, OK); }
        }
        protected void _unsubscribe_sink(UPnPService sender)
        {
            if (unsubscribe_sink != null) { unsubscribe_sink(this); }
        }
    }
}
