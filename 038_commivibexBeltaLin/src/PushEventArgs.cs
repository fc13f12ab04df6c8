/*
 * Event arguments that carry a list of access events to handlers, holding the list through a
 * read-write property that either side can replace.
 */
using System;
using System.Collections.Generic;


namespace com.mivibex.BeltaLin
{
    [Serializable()]
    public class PushEventArgs : EventArgs
    {
        List<AccessEvent> _obAccessEvent;

        public PushEventArgs(List<AccessEvent> obAccessEvent) : base()
        {
            // The list reference is kept, not copied, so later changes to it show through the
            // property; null is stored as is.
            this._obAccessEvent = obAccessEvent;
        }

        public List<AccessEvent> AccessEventData
        {
            get
            {
                return _obAccessEvent;
            }

            set
            {
                _obAccessEvent = value;
            }
        }
    }
}
