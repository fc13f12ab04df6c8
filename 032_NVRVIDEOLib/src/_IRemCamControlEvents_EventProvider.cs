/*
 * Connects .NET event handlers to a COM object's outgoing event interface through one lazily
 * created connection point. The constructor keeps the object's connection point container. The
 * first add call runs Init, which looks up the connection point and creates the helper list. Each
 * add advises a new sink helper carrying one delegate and records its cookie. Each remove
 * unadvises the first matching helper and, when the last one goes, releases the connection point
 * and clears the list so a later add starts over through Init.
 */
namespace NVRVIDEOLib {
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    internal sealed partial class _IRemCamControlEvents_EventProvider : _IRemCamControlEvents_Event, System.IDisposable {
        #region Constructor
        /// <summary>
        /// The cast throws InvalidCastException if the wrapped object does not implement
        /// IConnectionPointContainer, so a provider never exists without a container.
        /// </summary>
        public _IRemCamControlEvents_EventProvider(object RCW) {
            m_ConnectionPointContainer = (IConnectionPointContainer)RCW;
        }
        #endregion

        #region _IRemCamControlEvents_Event Member
        // Add sink for event OnCameraControlSession
        public void add_OnCameraControlSession(_IRemCamControlEvents_OnCameraControlSessionEventHandler NewSink) {
            // All add and remove calls lock on this instance, so the null checks, Init, Advise and
            // list updates for every event run one at a time.
            lock (this) {
                if (null == m_ConnectionPoint)
                    Init();

                // Save events sinks into a list
                _IRemCamControlEvents_SinkHelper EventSinkHelper = new _IRemCamControlEvents_SinkHelper();

                // Advise the connection point of our sink interface
                int Cookie;
                // Advise runs before the helper is listed, so if it throws, the list gains no
                // entry. The returned cookie is the only handle Unadvise accepts for this helper
                // later.
                m_ConnectionPoint.Advise(EventSinkHelper, out Cookie);
                EventSinkHelper.m_dwCookie = Cookie;
                // Each helper fills only the delegate field for its own event and leaves the
                // others null. One list therefore mixes helpers for all four events on the same
                // connection point.
                EventSinkHelper.m_OnCameraControlSessionDelegate = NewSink;
                m_aEventSinkHelpers.Add(EventSinkHelper);
            }
            return;
        }

        // Remove sink for event OnCameraControlSession
        public void remove_OnCameraControlSession(_IRemCamControlEvents_OnCameraControlSessionEventHandler OldSink) {
            lock (this) {
                // A null list means nothing was added yet or every sink was already removed. The
                // call then does nothing, and so does a handler that matches no helper.
                if (null != m_aEventSinkHelpers) {
                    // The count is read before removal. It later decides whether this was the last
                    // helper.
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++) {
                        _IRemCamControlEvents_SinkHelper EventSinkHelper = (_IRemCamControlEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Delegate Equals matches on target and method, so an equal but separately
                        // created delegate still matches. Helpers for other events are skipped
                        // because this field is null on them.
                        if (null != EventSinkHelper.m_OnCameraControlSessionDelegate && EventSinkHelper.m_OnCameraControlSessionDelegate.Equals(OldSink)) {
                            // Only the first match is removed. A handler added twice needs two
                            // remove calls, because each add advised its own helper.
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(EventSinkHelper.m_dwCookie);

                            // all sinks are disconnected from the connection point, release it
                            if (1 >= nCount) {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Setting both fields to null makes the next add call Init again
                                // for a fresh connection point and list.
                                m_aEventSinkHelpers = null;
                            }
                            // The break runs right after RemoveAt, so the loop never reads past
                            // the shortened list using the old count.
                            break;
                        }
                    }
                }
                return;
            }
        }

        // Add sink for event OnQueryFeatureList
        public void add_OnQueryFeatureList(_IRemCamControlEvents_OnQueryFeatureListEventHandler NewSink) {
            // Same steps as the OnCameraControlSession add, sharing the same connection point and
            // helper list.
            lock (this) {
                if (null == m_ConnectionPoint)
                    Init();

                // Save events sinks into a list
                _IRemCamControlEvents_SinkHelper EventSinkHelper = new _IRemCamControlEvents_SinkHelper();

                // Advise the connection point of our sink interface
                int Cookie;
                m_ConnectionPoint.Advise(EventSinkHelper, out Cookie);
                EventSinkHelper.m_dwCookie = Cookie;
                EventSinkHelper.m_OnQueryFeatureListDelegate = NewSink;
                m_aEventSinkHelpers.Add(EventSinkHelper);
            }
            return;
        }

        // Remove sink for event OnQueryFeatureList
        public void remove_OnQueryFeatureList(_IRemCamControlEvents_OnQueryFeatureListEventHandler OldSink) {
            // Same matching and release rules as the OnCameraControlSession remove, checked
            // against the OnQueryFeatureList field.
            lock (this) {
                if (null != m_aEventSinkHelpers) {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++) {
                        _IRemCamControlEvents_SinkHelper EventSinkHelper = (_IRemCamControlEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (null != EventSinkHelper.m_OnQueryFeatureListDelegate && EventSinkHelper.m_OnQueryFeatureListDelegate.Equals(OldSink)) {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(EventSinkHelper.m_dwCookie);

                            // all sinks are disconnected from the connection point, release it
                            if (1 >= nCount) {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }

        // Add sink for event OnQueryQuickViewList
        public void add_OnQueryQuickViewList(_IRemCamControlEvents_OnQueryQuickViewListEventHandler NewSink) {
            // Same steps as the other adds. The helper sets only its OnQueryQuickViewList
            // delegate.
            lock (this) {
                if (null == m_ConnectionPoint)
                    Init();

                // Save events sinks into a list
                _IRemCamControlEvents_SinkHelper EventSinkHelper = new _IRemCamControlEvents_SinkHelper();

                // Advise the connection point of our sink interface
                int Cookie;
                m_ConnectionPoint.Advise(EventSinkHelper, out Cookie);
                EventSinkHelper.m_dwCookie = Cookie;
                EventSinkHelper.m_OnQueryQuickViewListDelegate = NewSink;
                m_aEventSinkHelpers.Add(EventSinkHelper);
            }
            return;
        }

        // Remove sink for event OnQueryQuickViewList
        public void remove_OnQueryQuickViewList(_IRemCamControlEvents_OnQueryQuickViewListEventHandler OldSink) {
            // Same matching and release rules as the other removes, checked against the
            // OnQueryQuickViewList field.
            lock (this) {
                if (null != m_aEventSinkHelpers) {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++) {
                        _IRemCamControlEvents_SinkHelper EventSinkHelper = (_IRemCamControlEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (null != EventSinkHelper.m_OnQueryQuickViewListDelegate && EventSinkHelper.m_OnQueryQuickViewListDelegate.Equals(OldSink)) {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(EventSinkHelper.m_dwCookie);

                            // all sinks are disconnected from the connection point, release it
                            if (1 >= nCount) {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }

        // Add sink for event OnQueryPatternList
        public void add_OnQueryPatternList(_IRemCamControlEvents_OnQueryPatternListEventHandler NewSink) {
            // Same steps as the other adds. The helper sets only its OnQueryPatternList delegate.
            lock (this) {
                if (null == m_ConnectionPoint)
                    Init();

                // Save events sinks into a list
                _IRemCamControlEvents_SinkHelper EventSinkHelper = new _IRemCamControlEvents_SinkHelper();

                // Advise the connection point of our sink interface
                int Cookie;
                m_ConnectionPoint.Advise(EventSinkHelper, out Cookie);
                EventSinkHelper.m_dwCookie = Cookie;
                EventSinkHelper.m_OnQueryPatternListDelegate = NewSink;
                m_aEventSinkHelpers.Add(EventSinkHelper);
            }
            return;
        }

        // Remove sink for event OnQueryPatternList
        public void remove_OnQueryPatternList(_IRemCamControlEvents_OnQueryPatternListEventHandler OldSink) {
            // Same matching and release rules as the other removes, checked against the
            // OnQueryPatternList field.
            lock (this) {
                if (null != m_aEventSinkHelpers) {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++) {
                        _IRemCamControlEvents_SinkHelper EventSinkHelper = (_IRemCamControlEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (null != EventSinkHelper.m_OnQueryPatternListDelegate && EventSinkHelper.m_OnQueryPatternListDelegate.Equals(OldSink)) {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(EventSinkHelper.m_dwCookie);

                            // all sinks are disconnected from the connection point, release it
                            if (1 >= nCount) {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
                return;
            }
        }
        #endregion

        #region Initialization

        // Get the ConnectionPoint for this type of outgoing interface from IRemCamControl
        // and create an ArrayList to store sinks
        private void Init() {
            // Init runs only from the add methods, inside their lock, and only while the
            // connection point is null.
            IConnectionPoint pConnectionPoint = null;
            System.Guid aGUID = new System.Guid(new byte[] { 0x7d, 0x88, 0xf4, 0xf4, 0x29, 0x8c, 0x20, 0x4f, 0xa6, 0x1c, 0x3f, 0xb3, 0x50, 0xef, 0xb4, 0x20 });
            // The interface ID built above selects which outgoing interface of the container to
            // connect to.
            m_ConnectionPointContainer.FindConnectionPoint(ref aGUID, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            // The list is created here and not in the constructor, so it exists only while a
            // connection point is held.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        #endregion

        #region Class Member
        /// <summary>
        /// Set once in the constructor and never cleared, so Init can run again after every sink
        /// has been removed.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds sink helpers in the order they were advised. It is null until the first add and
        /// again after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected. Each add checks this field to decide whether Init must run
        /// first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        #endregion

        /// <summary>
        /// Dispose neither unadvises nor releases anything itself. It looks up Object.Finalize,
        /// invokes it on this instance through reflection, and then tells the runtime not to
        /// finalize the instance again.
        /// </summary>
        public void Dispose() {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
