/*
 * Exposes a COM component's outgoing event interface as five .NET events. Adding a handler on the
 * coclass reaches the provider's Add, which finds the component's connection point on first use,
 * advises a new sink helper that holds just that handler, and keeps the helper in a list. Remove
 * finds the helper by delegate equality and unadvises its cookie. When the list empties, Remove
 * releases the connection point, so the next Add looks it up again.
 */
namespace FenneTix
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// The coclass interface: it carries the IID of the default interface _DSelvorixExtended, and
    /// `new SelvorixExtended()` creates a SelvorixExtendedClass.
    /// </summary>
    [ComImport, Guid("C7AF0668-30C2-4B42-B080-3B113C299A52"), CoClass(typeof(SelvorixExtendedClass))]
    public interface SelvorixExtended : _DSelvorixExtended, _DSelvorixExtendedEvents_Event
    {
    }

    /// <summary>
    /// The events of _DSelvorixExtendedEvents as .NET events; the runtime hands each add and
    /// remove on the coclass to a _DSelvorixExtendedEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_DSelvorixExtendedEvents), typeof(_DSelvorixExtendedEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface _DSelvorixExtendedEvents_Event
    {
        event _DSelvorixExtendedEvents_OnStatusEventEventHandler OnStatusEvent;
        event _DSelvorixExtendedEvents_OnTextEventEventHandler OnTextEvent;
        event _DSelvorixExtendedEvents_OnConnectionEventEventHandler OnConnectionEvent;
        event _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler OnAddConferenceEvent;
        event _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler OnWhisperTextEvent;
    }

    /// <summary>
    /// Each added handler gets its own _DSelvorixExtendedEvents_SinkHelper, advised on the
    /// component's connection point for _DSelvorixExtendedEvents; the connection point is looked up
    /// at the first add and released when the last handler goes.
    /// </summary>
    internal sealed class _DSelvorixExtendedEvents_EventProvider : _DSelvorixExtendedEvents_Event
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Add creates this list together with m_ConnectionPoint and Remove nulls both together, so
        /// they are always both null or both set; it holds one helper per live subscription across
        /// all five events.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        public _DSelvorixExtendedEvents_EventProvider(object pParent)
        {
            // The cast throws InvalidCastException if the parent does not implement
            // IConnectionPointContainer; nothing is advised until the first Add.
            m_ConnectionPointContainer = (IConnectionPointContainer)pParent;
        }

        private void Add(Action<_DSelvorixExtendedEvents_SinkHelper> setDelegate)
        {
            // Add and Remove lock the same object, so the list, the cookies and the connection
            // point change together.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Guid iid = typeof(_DSelvorixExtendedEvents).GUID;
                    m_ConnectionPointContainer.FindConnectionPoint(ref iid, out m_ConnectionPoint);
                    m_aEventSinkHelpers = new ArrayList();
                }
                _DSelvorixExtendedEvents_SinkHelper sinkHelper = new _DSelvorixExtendedEvents_SinkHelper();
                // Advise writes the cookie straight into the helper, and Remove needs that cookie
                // for Unadvise; if Advise throws, the helper never gets a delegate or enters the
                // list.
                m_ConnectionPoint.Advise(sinkHelper, out sinkHelper.m_dwCookie);
                // Each helper holds one delegate; adding the same handler twice gives two helpers
                // and two cookies.
                setDelegate(sinkHelper);
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        private void Remove(Func<_DSelvorixExtendedEvents_SinkHelper, Delegate> getDelegate, Delegate handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null) return;
                // Changing the list inside this foreach works only because the method returns
                // right after, before the enumerator moves on.
                foreach (_DSelvorixExtendedEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                {
                    // Helpers made for other events have this field null and are skipped; Equals
                    // also matches a different delegate instance with the same target and method.
                    // If no helper matches, nothing changes.
                    if (getDelegate(sinkHelper) != null && getDelegate(sinkHelper).Equals(handler))
                    {
                        m_aEventSinkHelpers.Remove(sinkHelper);
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // After the last subscription goes, both fields are nulled, so the next
                        // Add calls FindConnectionPoint again.
                        if (m_aEventSinkHelpers.Count == 0)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        return;
                    }
                }
            }
        }

        public event _DSelvorixExtendedEvents_OnStatusEventEventHandler OnStatusEvent
        {
            // The lambda stores value in the one field of the new helper that belongs to this
            // event, and the remove accessor reads that same field to find it.
            add { Add(s => s.m_OnStatusEventDelegate = value); }
            remove { Remove(s => s.m_OnStatusEventDelegate, value); }
        }

        public event _DSelvorixExtendedEvents_OnTextEventEventHandler OnTextEvent
        {
            add { Add(s => s.m_OnTextEventDelegate = value); }
            remove { Remove(s => s.m_OnTextEventDelegate, value); }
        }

        public event _DSelvorixExtendedEvents_OnConnectionEventEventHandler OnConnectionEvent
        {
            add { Add(s => s.m_OnConnectionEventDelegate = value); }
            remove { Remove(s => s.m_OnConnectionEventDelegate, value); }
        }

        public event _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler OnAddConferenceEvent
        {
            add { Add(s => s.m_OnAddConferenceEventDelegate = value); }
            remove { Remove(s => s.m_OnAddConferenceEventDelegate, value); }
        }

        public event _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler OnWhisperTextEvent
        {
            add { Add(s => s.m_OnWhisperTextEventDelegate = value); }
            remove { Remove(s => s.m_OnWhisperTextEventDelegate, value); }
        }
    }
}
