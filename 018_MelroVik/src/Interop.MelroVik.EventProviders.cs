/*
 * Bridges COM connection-point events to .NET delegates, with one provider class for each of three
 * event interfaces. Each provider is built from a COM object cast to IConnectionPointContainer. On
 * the first handler added, it looks up the connection point for its interface GUID and creates a
 * list of sink helpers. Every add creates a new sink helper, advises it on the connection point,
 * and stores the returned cookie and the delegate in it. The helper is appended to a list shared
 * by all events of that provider. Each remove unadvises the first helper whose delegate for that
 * event equals the given one; removing the last helper releases the connection point and clears
 * both fields, so the next add looks it up again.
 */
#pragma warning disable 1591

namespace MelroVik {
    
    
    /// <summary>
    ///_IVelnerioVDBStreamImportEvents_EventProvider
    /// </summary>
    internal sealed partial class _IVelnerioVDBStreamImportEvents_EventProvider : _IVelnerioVDBStreamImportEvents_Event, global::System.IDisposable {
        
        /// <summary>
        /// Source of the connection point; set once by the constructor and read only by Init.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds the sink helpers for both events of this provider, one per added handler. It is
        /// null before the first add and after the last helper is removed, and remove treats null
        /// as nothing to do.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add, and null again after the last helper is removed; add uses null
        /// as the signal to call Init.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point and starts an empty helper list. It is called only from
        /// add methods while the instance lock is held, so two threads cannot both initialize.
        /// </summary>
        private void Init() {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            // Identifies the event interface whose connection point is requested from the
            // container.
            global::System.Guid _IVelnerioVDBStreamImportEventsGuid = new global::System.Guid(new byte[] { 131, 97, 221, 52, 11, 1, 214, 17, 154, 241, 0, 3, 71, 117, 100, 235 });
            m_ConnectionPointContainer.FindConnectionPoint(ref _IVelnerioVDBStreamImportEventsGuid, out pConnectionPoint);
            m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }
        /// <summary>
        /// Gives each delegate its own sink helper, so every handler has its own COM connection and
        /// cookie instead of sharing one sink.
        /// </summary>
        public void add_OnProgress(_IVelnerioVDBStreamImportEvents_OnProgressEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioVDBStreamImportEvents_SinkHelper sinkHelper = new _IVelnerioVDBStreamImportEvents_SinkHelper();
                int pdwCookie = 0;
                // Advise registers the sink with the COM source and returns a cookie. The cookie
                // is kept in the helper because Unadvise needs it to end this one connection.
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_OnProgressDelegate = pDelegate;
                // The list is shared with FileSegment helpers, so its count covers handlers of
                // both events.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removes at most one subscription: the first helper, in add order, whose OnProgress
        /// delegate equals pDelegate. Delegate equality compares target and method, so a handler
        /// added twice needs two removes. A delegate that was never added, or a call before any
        /// add, changes nothing.
        /// </summary>
        public void remove_OnProgress(_IVelnerioVDBStreamImportEvents_OnProgressEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    _IVelnerioVDBStreamImportEvents_SinkHelper sinkHelper = null;
                    // Count is read once, before any removal, so after RemoveAt it still holds the
                    // old size, and the check below relies on that.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        do  {
                            sinkHelper = ((_IVelnerioVDBStreamImportEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Helpers created for FileSegment leave this delegate null, so the
                            // null check skips them.
                            if (((sinkHelper.m_OnProgressDelegate != null) 
                                        && sinkHelper.m_OnProgressDelegate.Equals(pDelegate))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // Uses the cookie saved by add, so only this helper's connection
                                // ends.
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // A count above 1 means helpers of either event are still listed,
                                // so the connection point is kept. Example: with one OnProgress
                                // and one FileSegment handler, count is 2, so removing OnProgress
                                // keeps it. A later FileSegment remove sees a count of 1 and falls
                                // through.
                                if ((count > 1)) {
                                    break;
                                }
                                // With the last helper gone, the wrapper for the connection point
                                // is released and both fields are nulled, so a later add runs Init
                                // again.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Same steps as add_OnProgress, but the helper carries only the FileSegment delegate.
        /// </summary>
        public void add_FileSegment(_IVelnerioVDBStreamImportEvents_FileSegmentEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioVDBStreamImportEvents_SinkHelper sinkHelper = new _IVelnerioVDBStreamImportEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_FileSegmentDelegate = pDelegate;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Mirrors remove_OnProgress. Matching looks only at the FileSegment field, so an
        /// OnProgress handler equal to pDelegate is never removed here.
        /// </summary>
        public void remove_FileSegment(_IVelnerioVDBStreamImportEvents_FileSegmentEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    _IVelnerioVDBStreamImportEvents_SinkHelper sinkHelper = null;
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        do  {
                            sinkHelper = ((_IVelnerioVDBStreamImportEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_FileSegmentDelegate != null) 
                                        && sinkHelper.m_FileSegmentDelegate.Equals(pDelegate))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// The cast requires the object to support IConnectionPointContainer and fails here rather
        /// than at the first add. No connection point is looked up yet.
        /// </summary>
        public _IVelnerioVDBStreamImportEvents_EventProvider(object pUnk) {
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(pUnk));
        }
        /// <summary>
        /// Runs this object's finalization logic directly, then tells the GC not to run the
        /// finalizer for it again.
        /// </summary>
        public void Dispose() {
            this.Finalize();
            global::System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///_IVelnerioStreamEvents_EventProvider
    /// </summary>
    internal sealed partial class _IVelnerioStreamEvents_EventProvider : _IVelnerioStreamEvents_Event, global::System.IDisposable {
        
        /// <summary>
        /// Same role as in the import provider: the constructor sets it and Init reads it.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// This provider exposes only OnOpenNewReadFile, so every helper in the list belongs to
        /// that event.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Same lazy lookup as the other providers, with a different interface GUID; it runs under
        /// the lock taken by the add method.
        /// </summary>
        private void Init() {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            global::System.Guid _IVelnerioStreamEventsGuid = new global::System.Guid(new byte[] { 96, 63, 79, 62, 76, 23, 210, 17, 153, 30, 0, 128, 200, 102, 110, 109 });
            m_ConnectionPointContainer.FindConnectionPoint(ref _IVelnerioStreamEventsGuid, out pConnectionPoint);
            m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }
        /// <summary>
        /// Each handler gets its own sink helper and cookie, added while the instance lock is held.
        /// </summary>
        public void add_OnOpenNewReadFile(_IVelnerioStreamEvents_OnOpenNewReadFileEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioStreamEvents_SinkHelper sinkHelper = new _IVelnerioStreamEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_OnOpenNewReadFileDelegate = pDelegate;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removes the first helper whose delegate equals pDelegate. Because there is only one
        /// event type, count is the number of handlers still subscribed.
        /// </summary>
        public void remove_OnOpenNewReadFile(_IVelnerioStreamEvents_OnOpenNewReadFileEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    _IVelnerioStreamEvents_SinkHelper sinkHelper = null;
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        do  {
                            sinkHelper = ((_IVelnerioStreamEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnOpenNewReadFileDelegate != null) 
                                        && sinkHelper.m_OnOpenNewReadFileDelegate.Equals(pDelegate))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: after two adds count is 2, so the first remove only
                                // unadvises one helper. The second remove sees a count of 1 and
                                // releases the connection point.
                                if ((count > 1)) {
                                    break;
                                }
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Stores the container only; the connection point is found on the first add.
        /// </summary>
        public _IVelnerioStreamEvents_EventProvider(object pUnk) {
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(pUnk));
        }
        /// <summary>
        /// Same pattern as the other providers: direct finalization, then suppression so the GC
        /// skips it.
        /// </summary>
        public void Dispose() {
            this.Finalize();
            global::System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///_IVelnerioVDBStreamExportEvents_EventProvider
    /// </summary>
    internal sealed partial class _IVelnerioVDBStreamExportEvents_EventProvider : _IVelnerioVDBStreamExportEvents_Event, global::System.IDisposable {
        
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// One list holds both OnError and OnProgress helpers, so the connection point stays alive
        /// while a handler of either event remains.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Differs from the other two providers only in the interface GUID it looks up.
        /// </summary>
        private void Init() {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            global::System.Guid _IVelnerioVDBStreamExportEventsGuid = new global::System.Guid(new byte[] { 4, 233, 216, 242, 37, 238, 213, 17, 154, 241, 0, 3, 71, 117, 100, 235 });
            m_ConnectionPointContainer.FindConnectionPoint(ref _IVelnerioVDBStreamExportEventsGuid, out pConnectionPoint);
            m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }
        /// <summary>
        /// Adds an OnError subscription with its own helper and cookie. The connection point is
        /// found on the first add of either event.
        /// </summary>
        public void add_OnError(_IVelnerioVDBStreamExportEvents_OnErrorEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioVDBStreamExportEvents_SinkHelper sinkHelper = new _IVelnerioVDBStreamExportEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                // Only the OnError field is set, which is how remove_OnError later tells its
                // helpers apart from OnProgress ones.
                sinkHelper.m_OnErrorDelegate = pDelegate;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Removes the first helper whose OnError delegate equals pDelegate. Helpers added for
        /// OnProgress have a null OnError field and are skipped.
        /// </summary>
        public void remove_OnError(_IVelnerioVDBStreamExportEvents_OnErrorEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    _IVelnerioVDBStreamExportEvents_SinkHelper sinkHelper = null;
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        do  {
                            sinkHelper = ((_IVelnerioVDBStreamExportEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnErrorDelegate != null) 
                                        && sinkHelper.m_OnErrorDelegate.Equals(pDelegate))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: one OnError and two OnProgress handlers give a count of
                                // 3, so removing OnError only unadvises. The connection point is
                                // released only by the remove that finds a count of 1.
                                if ((count > 1)) {
                                    break;
                                }
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Same steps as add_OnError; the helper goes into the same shared list.
        /// </summary>
        public void add_OnProgress(_IVelnerioVDBStreamExportEvents_OnProgressEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioVDBStreamExportEvents_SinkHelper sinkHelper = new _IVelnerioVDBStreamExportEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_OnProgressDelegate = pDelegate;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Mirrors remove_OnError, matching only the OnProgress delegate field.
        /// </summary>
        public void remove_OnProgress(_IVelnerioVDBStreamExportEvents_OnProgressEventHandler pDelegate) {
            global::System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    _IVelnerioVDBStreamExportEvents_SinkHelper sinkHelper = null;
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if ((0 < count)) {
                        do  {
                            sinkHelper = ((_IVelnerioVDBStreamExportEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnProgressDelegate != null) 
                                        && sinkHelper.m_OnProgressDelegate.Equals(pDelegate))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                // After this, the provider holds no reference to the connection
                                // point, only to the container it was built from.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < count));
                    }
                }
            }
            finally {
                global::System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Stores the container; Init runs later, under the lock, on the first add.
        /// </summary>
        public _IVelnerioVDBStreamExportEvents_EventProvider(object pUnk) {
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(pUnk));
        }
        /// <summary>
        /// Same disposal pattern as the other two providers.
        /// </summary>
        public void Dispose() {
            this.Finalize();
            global::System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
