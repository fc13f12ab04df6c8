/*
 * Connects .NET event subscriptions to a COM connection point. Each add_ method advises the COM
 * source with a new sink helper that carries one delegate. Each remove_ method finds the helper
 * holding an equal delegate and unadvises it by its cookie. The connection point is looked up
 * lazily on the first subscription, from the container passed to the constructor. It is released
 * when the last helper is removed, so the next subscription looks it up again; all add and remove
 * methods lock on the provider instance and share the helper list and connection point.
 */
namespace KeyBdInterface 
{
    using System.Runtime.InteropServices;
    using System;
    using System.Collections;
    using System.Reflection;

    internal sealed partial class __KeyBdInterfaceControl_EventProvider : __KeyBdInterfaceControl_Event,IDisposable
    {
        /// <summary>
        /// Set once by the constructor and kept for the provider's lifetime; every Init call asks
        /// it for the connection point, including after a full unsubscribe and re-subscribe.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per subscription, in the order added, across all events. It is
        /// null before the first add and again after the last helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no subscriber is attached. The add_ methods test it to decide whether Init
        /// must run before they can call Advise.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Looks up the connection point for the event interface whose ID is built below and starts
        /// an empty helper list. It is called only from add_ methods, inside their lock, when no
        /// connection point is held.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint pCP = null;
            Guid _IID_Guid = new Guid(0x83174D37, 0x5AE6, 0x466F, 0xBF, 0xBC, 100, 0x5B, 0x9F, 0x77, 0x5B, 0x23);
            m_ConnectionPointContainer.FindConnectionPoint(ref _IID_Guid, out pCP);
            m_ConnectionPoint = (UCOMIConnectionPoint) pCP;
            // A fresh list replaces the one that the last remove set to null, so re-subscribing
            // starts with no leftover helpers.
            m_aEventSinkHelpers = new ArrayList();
        }
        /// <summary>
        /// Each call creates and advises its own sink helper, even for a handler already added.
        /// Adding the same handler twice therefore leaves two advised helpers, and both must be
        /// removed to detach it fully.
        /// </summary>
        public void add_pelcoAlarmAcknowledged(__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler handler)
        {
            lock(this)
            {
                // Lazy setup: the first subscriber, or the first one after every helper was
                // removed, triggers the connection point lookup.
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                // Advise registers the helper with the COM source and returns the cookie that
                // Unadvise later needs. If Advise throws, the helper is never added to the list,
                // so no cookie for it is kept.
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                // Only this event's delegate field is assigned here. The remove methods rely on
                // this to tell helpers for different events apart within the shared list.
                sinkHelper.m_pelcoAlarmAcknowledgedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Detaches the first helper whose delegate for this event equals the handler. A handler
        /// that was never added, or a call when nothing is subscribed, leaves everything unchanged.
        /// </summary>
        public void remove_pelcoAlarmAcknowledged(__KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler handler)
        {
            lock(this)
            {
                // The list is null when nothing is subscribed, so the count falls back to 0 and
                // the loop body never runs.
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    // Delegate equality compares target and method. A new delegate built from the
                    // same method and object therefore matches the stored one.
                    if ((sinkHelper.m_pelcoAlarmAcknowledgedDelegate != null) && sinkHelper.m_pelcoAlarmAcknowledgedDelegate.Equals(handler))
                    {
                        // The helper leaves the list before Unadvise is called. The break below is
                        // required because aCnt no longer matches the list once an item has been
                        // removed.
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // aCnt is the count from before RemoveAt, so 1 means the list is now
                        // empty. With one helper, aCnt is 1 and the connection point is released;
                        // with three helpers, aCnt is 3 and the connection point stays.
                        if (aCnt == 1)
                        {
                            // Releasing the wrapper and nulling both fields returns the provider
                            // to its starting state, so the next add_ call runs Init again.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Follows the same scheme as the pair above: the handler goes into this event's own helper
        /// field, which the matching remove_ method checks.
        /// </summary>
        public void add_pelcoAlarmTriggered(__KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                // The cookie is stored on the helper right after Advise because it is the only
                // handle the remove_ method has for Unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_pelcoAlarmTriggeredDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Only helpers whose field for this event is set can match. A helper added for another
        /// event is skipped, even if it holds an equal delegate.
        /// </summary>
        public void remove_pelcoAlarmTriggered(__KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_pelcoAlarmTriggeredDelegate != null) && sinkHelper.m_pelcoAlarmTriggeredDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        // Unadvise uses the cookie recorded when this helper was advised, so it
                        // detaches exactly this subscription and leaves the others in the list
                        // attached.
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes one handler per call through a new advised helper. Init runs first if no
        /// connection point is held.
        /// </summary>
        public void add_salvoSelected(__KeyBdInterfaceControl_salvoSelectedEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_salvoSelectedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Removes at most one helper per call. If the same handler was added twice, a second call
        /// is needed for the second helper.
        /// </summary>
        public void remove_salvoSelected(__KeyBdInterfaceControl_salvoSelectedEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_salvoSelectedDelegate != null) && sinkHelper.m_salvoSelectedDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // The check uses the pre-removal count, so it releases the connection
                        // point only when this was the sole remaining helper of any event.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Works like the other add_ methods. The shared list and connection point mean subscribers
        /// of every event count toward keeping the connection alive.
        /// </summary>
        public void add_panLeft(__KeyBdInterfaceControl_panLeftEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_panLeftDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Matches on this event's delegate field only. The search stops at the first equal
        /// handler.
        /// </summary>
        public void remove_panLeft(__KeyBdInterfaceControl_panLeftEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_panLeftDelegate != null) && sinkHelper.m_panLeftDelegate.Equals(handler))
                    {
                        // Removal happens under the same lock as the add_ methods, so the list
                        // cannot change between the index lookup and RemoveAt.
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Adds a helper whose cookie and delegate are both set before it joins the list, so the
        /// remove_ methods never see a helper without a cookie.
        /// </summary>
        public void add_tiltDown(__KeyBdInterfaceControl_tiltDownEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_tiltDownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// If no helper holds an equal delegate for this event, the loop ends without changing the
        /// list or the connection point.
        /// </summary>
        public void remove_tiltDown(__KeyBdInterfaceControl_tiltDownEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_tiltDownDelegate != null) && sinkHelper.m_tiltDownDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // Example: with one helper for this event and two for others, aCnt is 3,
                        // so the connection point is kept for the remaining two.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Uses the same lazy Init path as every add_ method. The connection point is shared by all
        /// events, not held per event.
        /// </summary>
        public void add_tiltUp(__KeyBdInterfaceControl_tiltUpEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_tiltUpDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Finds the first helper whose delegate for this event equals the handler and detaches it.
        /// </summary>
        public void remove_tiltUp(__KeyBdInterfaceControl_tiltUpEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_tiltUpDelegate != null) && sinkHelper.m_tiltUpDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // Only the removal of the last helper of any event, where aCnt is 1 before
                        // RemoveAt, releases the wrapper and resets the fields.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Each subscription costs one Advise call on the COM source and one list entry until it is
        /// removed.
        /// </summary>
        public void add_panRight(__KeyBdInterfaceControl_panRightEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_panRightDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Does nothing when the list is null, as after the last remove or before any add.
        /// </summary>
        public void remove_panRight(__KeyBdInterfaceControl_panRightEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_panRightDelegate != null) && sinkHelper.m_panRightDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // After this block, m_ConnectionPoint is null again, which the add_
                        // methods test to decide whether to call Init.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Same add scheme: lazy Init, then Advise, then the cookie and delegate are recorded and
        /// the helper is appended to the list.
        /// </summary>
        public void add_ZOOMOUT(__KeyBdInterfaceControl_ZOOMOUTEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_ZOOMOUTDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Searches the list in insertion order, so among duplicates the earliest added helper is
        /// the one removed.
        /// </summary>
        public void remove_ZOOMOUT(__KeyBdInterfaceControl_ZOOMOUTEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_ZOOMOUTDelegate != null) && sinkHelper.m_ZOOMOUTDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // aCnt is read before RemoveAt, so 1 here means the list is now empty
                        // rather than holding one helper.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Creates a separate helper even if the same delegate is already subscribed to another
        /// event.
        /// </summary>
        public void add_ZOOMIN(__KeyBdInterfaceControl_ZOOMINEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_ZOOMINDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Compares only this event's delegate field, so helpers for other events with an equal
        /// delegate are left in place.
        /// </summary>
        public void remove_ZOOMIN(__KeyBdInterfaceControl_ZOOMINEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_ZOOMINDelegate != null) && sinkHelper.m_ZOOMINDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Appends the helper after a successful Advise, keeping the list and the advised
        /// connections in step.
        /// </summary>
        public void add_cameraSelected(__KeyBdInterfaceControl_cameraSelectedEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_cameraSelectedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Unadvises using the helper's stored cookie once an equal delegate is found for this
        /// event.
        /// </summary>
        public void remove_cameraSelected(__KeyBdInterfaceControl_cameraSelectedEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_cameraSelectedDelegate != null) && sinkHelper.m_cameraSelectedDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Follows the same lazy Init, Advise and append sequence as the other add_ methods, all
        /// under the instance lock.
        /// </summary>
        public void add_slotSelected(__KeyBdInterfaceControl_slotSelectedEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_slotSelectedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Leaves the list and connection point untouched when no helper holds an equal delegate
        /// for this event.
        /// </summary>
        public void remove_slotSelected(__KeyBdInterfaceControl_slotSelectedEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_slotSelectedDelegate != null) && sinkHelper.m_slotSelectedDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Each call advises a new helper; the connection point is looked up only when none is
        /// currently held.
        /// </summary>
        public void add_monitorSelected(__KeyBdInterfaceControl_monitorSelectedEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_monitorSelectedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Removes the first matching helper, then breaks so that the stale aCnt never drives the
        /// loop past the end of the list.
        /// </summary>
        public void remove_monitorSelected(__KeyBdInterfaceControl_monitorSelectedEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_monitorSelectedDelegate != null) && sinkHelper.m_monitorSelectedDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Subscribes in the same way as the other add_ methods; only the delegate field assigned
        /// on the helper differs.
        /// </summary>
        public void add_dataReceived(__KeyBdInterfaceControl_dataReceivedEventHandler handler)
        {
            lock(this)
            {
                if (null == m_ConnectionPoint) Init();
                __KeyBdInterfaceControl_SinkHelper sinkHelper = new __KeyBdInterfaceControl_SinkHelper();
                int aCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out aCookie);
                sinkHelper.m_dwCookie = aCookie;
                sinkHelper.m_dataReceivedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }
        /// <summary>
        /// Removes a subscription for this event by delegate equality, checking only this event's
        /// helper field.
        /// </summary>
        public void remove_dataReceived(__KeyBdInterfaceControl_dataReceivedEventHandler handler)
        {
            lock(this)
            {
                int aCnt = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                for (int aInd = 0; aInd < aCnt; aInd++)
                {
                    __KeyBdInterfaceControl_SinkHelper sinkHelper = (__KeyBdInterfaceControl_SinkHelper) m_aEventSinkHelpers[aInd];
                    if ((sinkHelper.m_dataReceivedDelegate != null) && sinkHelper.m_dataReceivedDelegate.Equals(handler))
                    {
                        m_aEventSinkHelpers.RemoveAt(aInd); 
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // As in every remove_ method, reaching a count of 1 before removal means
                        // the last subscriber is gone, so the shared connection point is released.
                        if (aCnt == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Takes the COM object whose events are exposed. No connection point is looked up until
        /// the first add_ call.
        /// </summary>
        public __KeyBdInterfaceControl_EventProvider(Object container)
        {
            // For a COM object, the cast queries the object for the container interface and throws
            // InvalidCastException if it does not support it.
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }
        /// <summary>
        /// Runs this instance's finalization immediately, then stops the garbage collector from
        /// running it a second time.
        /// </summary>
        public void Dispose()
        {
            // Invoking Object.Finalize through reflection dispatches virtually, so whichever
            // Finalize override this instance's type has is the one that runs.
            typeof(Object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            // Called after finalization has already run here, so the collector does not run it
            // again later.
            GC.SuppressFinalize(this);
        }
    }
}
