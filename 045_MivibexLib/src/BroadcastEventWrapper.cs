using System;
using System.Linq;

namespace Mivibex.Lib
{
    // Object which holds the Event
    public class BroadcastEventWrapper : MarshalByRefObject
    {
        // Event
       
        private MessageArrivedHandler eMessageArrived;

        /// <summary>
        /// Clients subscribe through this wrapper so a remote sender holds a reference to it rather
        /// than to the client's own form or class.
        /// </summary>
        public event MessageArrivedHandler MessageArrivedLocally
        {
            // Synchronized locks the instance, so concurrent add and remove calls cannot lose a
            // handler.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                eMessageArrived += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                eMessageArrived -= value;
            }
        }

        // Method to call the Event handler from another app domain
        public void LocallyHandleMessageArrived(enumMsgType Type, Object Msg)
        {
            // Throws NullReferenceException when no handler is attached, and an exception from any
            // handler stops the handlers after it.
            eMessageArrived(Type, Msg);
        }

        // Override lifetime of the object so that it "lives" forever
        public override Object InitializeLifetimeService()
        {
            // Return null so that the object lives forever
            return null;
        }
    }
}
