/*
 * Connects the events of a COM video control's outgoing interface to .NET delegates. A provider
 * wraps the control's connection point container. The first handler added for any event looks up
 * one shared connection point. Each add call creates a fresh sink helper that holds only that
 * handler, advises the connection point with it, and records the helper and its cookie in one list
 * shared by all event kinds. Each remove call finds the first helper holding an equal delegate,
 * unadvises its cookie and drops it; when the last helper goes, the connection point is released
 * and both fields are nulled, so the next add starts over through Init. All add and remove calls
 * lock on the provider instance itself.
 */
namespace NVRVIDEOLib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class _INvrVideoCtrlEvents_EventProvider : _INvrVideoCtrlEvents_Event, IDisposable
    {
        /// <summary>
        /// Source object given to the constructor and kept for the provider's whole life, so Init
        /// can look the connection point up again after it has been released.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One entry per live subscription, across every event kind; each entry is a sink helper
        /// carrying its cookie and a single delegate field. It is null before the first add and
        /// after the last remove, always together with m_ConnectionPoint.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected. The add methods test this field, not the list, to decide
        /// whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the event interface identified by the GUID below and
        /// starts an empty helper list. It is reached only from the add methods, under the lock,
        /// when m_ConnectionPoint is null. If FindConnectionPoint returns a failing HRESULT, the
        /// runtime raises an exception, neither field is set, and the calling add method exits
        /// through its finally block.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            // Interface ID of the outgoing event interface, given as its 16 raw bytes; the
            // container must expose a connection point for exactly this ID.
            Guid riid = new Guid(new byte[] { 
                0x87, 240, 0x98, 0x62, 0x94, 0x27, 0x36, 0x4c, 0xbf, 0xe1, 0xd5, 0x54, 210, 4, 0x72, 0xb7
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (IConnectionPoint) ppCP;
            // A fresh list is made each time the connection point is reopened, so helpers from an
            // earlier connection, already unadvised, never mix with new ones.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes one handler by giving it its own sink connection. Adding the same handler
        /// twice advises two separate helpers with two cookies, and both stay listed until the
        /// handler is removed twice.
        /// </summary>
        public void add_OnPaneSelect(_INvrVideoCtrlEvents_OnPaneSelectEventHandler handler)
        {
            // Locking the provider makes the null check, Init, Advise and the list update one step
            // against concurrent add and remove calls. Exit sits in finally so an exception from
            // Init or Advise still releases the lock.
            Monitor.Enter(this);
            try
            {
                // Lazy connect: the first subscription of any kind opens the connection point, and
                // so does the first subscription after the last one was removed.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // Only the one delegate field set below is non-null on this helper. That is how
                // the remove methods tell apart helpers for different events in the shared list.
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                // Advise registers the helper as a sink and returns the cookie that Unadvise needs
                // later. If Advise throws, the helper is never added, so the list holds only
                // helpers that were advised.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie travels with the helper because it is the only key for undoing this
                // connection. List positions shift as entries are removed, so they can't serve
                // that role.
                helper.m_dwCookie = cookie;
                helper.m_OnPaneSelectDelegate = handler;
                // Example: three adds of any kinds leave three helpers in the list, each with its
                // own cookie.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Undoes at most one subscription: the first helper, in insertion order, whose pane-select
        /// delegate equals the handler. If the handler was never added, or no connection is open,
        /// nothing changes.
        /// </summary>
        public void remove_OnPaneSelect(_INvrVideoCtrlEvents_OnPaneSelectEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // A null list means no connection point is open, so there is nothing to unadvise.
                if (this.m_aEventSinkHelpers != null)
                {
                    // Count is read before any removal. It is a safe loop bound only because the
                    // loop breaks right after its single RemoveAt.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        // Delegate Equals compares target and method, so a separately created
                        // delegate for the same method on the same object still matches. Helpers
                        // for other events have null here and are skipped.
                        if ((helper.m_OnPaneSelectDelegate != null) && helper.m_OnPaneSelectDelegate.Equals(handler))
                        {
                            // The entry leaves the list first; its cookie is then unadvised so the
                            // source stops calling that sink.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count is the size before RemoveAt, so count <= 1 means the list is
                            // now empty. Example: with one subscription, count is 1 and the
                            // connection point is released; with two, count is 2 and it stays open
                            // for the other.
                            if (count <= 1)
                            {
                                // Drops the runtime wrapper's reference to the connection point.
                                // Both fields are nulled right after, so no later call reaches the
                                // released object and the next add goes through Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the pane-select pattern, storing the handler in the camera-drop slot. The helper
        /// list is shared with every other event, so this entry also counts toward keeping the
        /// connection point open.
        /// </summary>
        public void add_OnCameraDrop(_INvrVideoCtrlEvents_OnCameraDropEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCameraDropDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Looks only at helpers whose camera-drop field is set. A subscription made through
        /// another event's add method can't be undone here.
        /// </summary>
        public void remove_OnCameraDrop(_INvrVideoCtrlEvents_OnCameraDropEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCameraDropDelegate != null) && helper.m_OnCameraDropDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: with one pane-select and one camera-drop subscription,
                            // count is 2 here. Removing camera-drop leaves the connection open for
                            // pane-select.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// If handler is null, a helper is still advised and listed with a null delegate field.
        /// Every remove method skips helpers whose field is null, so no remove call matches that
        /// entry.
        /// </summary>
        public void add_OnRBClick(_INvrVideoCtrlEvents_OnRBClickEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnRBClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Passing null finds nothing, because each candidate's field must be non-null before
        /// Equals is called. The method then returns with no change.
        /// </summary>
        public void remove_OnRBClick(_INvrVideoCtrlEvents_OnRBClickEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnRBClickDelegate != null) && helper.m_OnRBClickDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Holds the same lock as every other add and remove method. Between the null check and
        /// Advise, no remove can release the connection point.
        /// </summary>
        public void add_OnCreated(_INvrVideoCtrlEvents_OnCreatedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCreatedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The break after the first match means a handler added twice needs two remove calls. Only
        /// the call that removes the last remaining entry closes the connection.
        /// </summary>
        public void remove_OnCreated(_INvrVideoCtrlEvents_OnCreatedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCreatedDelegate != null) && helper.m_OnCreatedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// When the list already holds helpers for other events, this reuses the open connection
        /// point and adds one more sink to it.
        /// </summary>
        public void add_OnDestroyed(_INvrVideoCtrlEvents_OnDestroyedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnDestroyedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// If the connection was already released, the list is null and the method returns at once
        /// without touching m_ConnectionPoint.
        /// </summary>
        public void remove_OnDestroyed(_INvrVideoCtrlEvents_OnDestroyedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnDestroyedDelegate != null) && helper.m_OnDestroyedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// A handler added here can only be removed by remove_OnUnexpectedDroppedConnection, since
        /// each remove method inspects only its own delegate field.
        /// </summary>
        public void add_OnUnexpectedDroppedConnection(_INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnUnexpectedDroppedConnectionDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Example: list is [A pane-select, B dropped-connection with g, C dropped-connection with
        /// h]. Removing h skips A (field null) and B (g not equal to h), then matches C at index 2.
        /// Count is 3, so the connection stays open for A and B.
        /// </summary>
        public void remove_OnUnexpectedDroppedConnection(_INvrVideoCtrlEvents_OnUnexpectedDroppedConnectionEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnUnexpectedDroppedConnectionDelegate != null) && helper.m_OnUnexpectedDroppedConnectionDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The helper joins the list only after Advise returns and its cookie is set. The lock
        /// keeps any remove from seeing it half set up.
        /// </summary>
        public void add_OnCameraControlSession(_INvrVideoCtrlEvents_OnCameraControlSessionEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCameraControlSessionDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches m_OnCameraControlSessionDelegate only. Helpers added through
        /// add_OnCameraControlSession2 use a separate field and are never touched here.
        /// </summary>
        public void remove_OnCameraControlSession(_INvrVideoCtrlEvents_OnCameraControlSessionEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCameraControlSessionDelegate != null) && helper.m_OnCameraControlSessionDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Init runs only while m_ConnectionPoint is null. The list it creates is reused by every
        /// later add until the last remove nulls both fields.
        /// </summary>
        public void add_OnQueryFeatureList(_INvrVideoCtrlEvents_OnQueryFeatureListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnQueryFeatureListDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unadvise is given the cookie stored by the matching add call. That cookie is what
        /// identifies this helper's sink on the connection point.
        /// </summary>
        public void remove_OnQueryFeatureList(_INvrVideoCtrlEvents_OnQueryFeatureListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnQueryFeatureListDelegate != null) && helper.m_OnQueryFeatureListDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Helpers are never shared between handlers, so each subscription costs its own Advise
        /// call on the connection point.
        /// </summary>
        public void add_OnQueryQuickViewList(_INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnQueryQuickViewListDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The scan runs over the shared list, so its length grows with the total number of
        /// subscriptions of all event kinds, not just this one.
        /// </summary>
        public void remove_OnQueryQuickViewList(_INvrVideoCtrlEvents_OnQueryQuickViewListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnQueryQuickViewListDelegate != null) && helper.m_OnQueryQuickViewListDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The helper is advised on the one shared connection point, whatever other events already
        /// hold subscriptions there.
        /// </summary>
        public void add_OnQueryPatternList(_INvrVideoCtrlEvents_OnQueryPatternListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnQueryPatternListDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Example: with a single pattern-list subscription, count is 1. The helper is removed and
        /// unadvised, the connection point is released, and the list becomes null, so a repeated
        /// identical call stops at the null check.
        /// </summary>
        public void remove_OnQueryPatternList(_INvrVideoCtrlEvents_OnQueryPatternListEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnQueryPatternListDelegate != null) && helper.m_OnQueryPatternListDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribing after every earlier handler was removed reopens the connection point through
        /// Init. The cookie then comes from the new connection.
        /// </summary>
        public void add_OnFullScreen(_INvrVideoCtrlEvents_OnFullScreenEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnFullScreenDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The lock is held across Unadvise and the release. An add on another thread waits, then
        /// finds m_ConnectionPoint null and reconnects instead of advising on a released object.
        /// </summary>
        public void remove_OnFullScreen(_INvrVideoCtrlEvents_OnFullScreenEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnFullScreenDelegate != null) && helper.m_OnFullScreenDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Any exception from Init or Advise reaches the caller. The finally block still exits the
        /// monitor, and the list is left unchanged.
        /// </summary>
        public void add_OnIncidentDrop(_INvrVideoCtrlEvents_OnIncidentDropEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnIncidentDropDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Equality, not reference identity, decides the match. For a multicast handler, Equals
        /// requires the same invocation list in the same order.
        /// </summary>
        public void remove_OnIncidentDrop(_INvrVideoCtrlEvents_OnIncidentDropEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnIncidentDropDelegate != null) && helper.m_OnIncidentDropDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The list keeps helpers in the order they were added. That order decides which entry a
        /// later remove finds first when duplicates exist.
        /// </summary>
        public void add_OnZoom(_INvrVideoCtrlEvents_OnZoomEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnZoomDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// When no helper matches, the loop runs to count and ends. The list and the connection
        /// point are left unchanged.
        /// </summary>
        public void remove_OnZoom(_INvrVideoCtrlEvents_OnZoomEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnZoomDelegate != null) && helper.m_OnZoomDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Each call adds exactly one list entry and one advised sink, so the list's length always
        /// equals the number of live connections on the connection point.
        /// </summary>
        public void add_OnCameraInfo(_INvrVideoCtrlEvents_OnCameraInfoEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCameraInfoDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The null check on the list guards the indexer and m_ConnectionPoint together, since both
        /// are set in Init and nulled together.
        /// </summary>
        public void remove_OnCameraInfo(_INvrVideoCtrlEvents_OnCameraInfoEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCameraInfoDelegate != null) && helper.m_OnCameraInfoDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Monitor.Enter is reentrant, so this add succeeds even when called on a thread that
        /// already holds the provider's lock.
        /// </summary>
        public void add_OnCameraRetry(_INvrVideoCtrlEvents_OnCameraRetryEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCameraRetryDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Each event has its own remove method and its own delegate field, so matching never
        /// crosses event kinds even when two delegates wrap the same method.
        /// </summary>
        public void remove_OnCameraRetry(_INvrVideoCtrlEvents_OnCameraRetryEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCameraRetryDelegate != null) && helper.m_OnCameraRetryDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Registers a mode-change handler through its own advised helper, listed beside the
        /// helpers for every other event.
        /// </summary>
        public void add_OnModeChange(_INvrVideoCtrlEvents_OnModeChangeEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnModeChangeDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// RemoveAt shifts later entries down by one. The break keeps the loop from reading past
        /// the shortened list with the old count.
        /// </summary>
        public void remove_OnModeChange(_INvrVideoCtrlEvents_OnModeChangeEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnModeChangeDelegate != null) && helper.m_OnModeChangeDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The session2 handler gets its own helper field. Its subscriptions are counted and
        /// released independently of add_OnCameraControlSession.
        /// </summary>
        public void add_OnCameraControlSession2(_INvrVideoCtrlEvents_OnCameraControlSession2EventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _INvrVideoCtrlEvents_SinkHelper helper = new _INvrVideoCtrlEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnCameraControlSession2Delegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Like every remove method here, this one closes the connection only when it removes the
        /// final entry across all event kinds, not the final entry for this event.
        /// </summary>
        public void remove_OnCameraControlSession2(_INvrVideoCtrlEvents_OnCameraControlSession2EventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        _INvrVideoCtrlEvents_SinkHelper helper = (_INvrVideoCtrlEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                        if ((helper.m_OnCameraControlSession2Delegate != null) && helper.m_OnCameraControlSession2Delegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // If count is 2 or more, other subscriptions remain. Their cookies
                            // still refer to this connection point, so it must stay open.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                // Nulling the list here is what makes a later remove call return
                                // early, and what makes the next add take the Init path, since
                                // Init is reached through the null m_ConnectionPoint.
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only stores the container and makes no COM call until the first add. A provider that
        /// never gets a handler never touches the connection point.
        /// </summary>
        public _INvrVideoCtrlEvents_EventProvider(object container)
        {
            // For a COM object this cast queries for the interface. A source without connection
            // points throws InvalidCastException here, at construction, rather than at the first
            // subscription.
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Runs the instance's Finalize through reflection, then tells the GC not to finalize the
        /// object again.
        /// </summary>
        public void Dispose()
        {
            // GetMethod takes Finalize from object, but MethodInfo.Invoke dispatches virtually, so
            // any override on this instance is what runs.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            // Comes after the explicit Finalize call, so the GC will not run that same cleanup a
            // second time.
            GC.SuppressFinalize(this);
        }
    }
}
