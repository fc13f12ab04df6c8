/*
 * Lets managed code attach .NET delegates to the COM event source of a container object, using one
 * sink object per subscribed handler. The constructor only stores the container; the first add_
 * call runs Init, which finds the connection point for one source interface and starts an empty
 * list of sink helpers. Each add_ method advises a new sink that holds one delegate and its
 * cookie. The matching remove_ method finds the first sink whose delegate of that kind equals its
 * argument, removes it from the list and unadvises it. All add_ and remove_ methods share the
 * connection point and the list and take a lock on this instance; when the last sink of any kind
 * goes, the connection point is released and both fields return to null, so the next add_ starts
 * over.
 */
namespace NVRPLAYERUILib {
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    internal sealed partial class _IVelnerioPlayerUIEvents_EventProvider : IDisposable {
        
        /// <summary>
        /// Called only from the add_ methods, while the lock is held and only when
        /// m_ConnectionPoint is null, so it runs once each time subscribing starts from nothing. It
        /// always builds a new empty list, which fits, because a null connection point means the
        /// old list was dropped along with it or never existed.
        /// </summary>
        private void Init() {
            // Kept as a local so that m_ConnectionPoint is assigned only after FindConnectionPoint
            // returns; if the lookup throws, the field stays null and the next add_ call tries
            // Init again.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // The sixteen bytes form the interface ID of the event source interface; the container
            // has to expose a connection point for exactly this ID.
            Guid g = new Guid(new byte[] {
                        95,
                        248,
                        53,
                        157,
                        202,
                        158,
                        126,
                        72,
                        178,
                        209,
                        217,
                        75,
                        139,
                        101,
                        124,
                        28});
            // If the container has no connection point for this ID, the call fails and the
            // exception leaves through the calling add_ method's finally block, which still
            // releases the lock.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            // From here on every add_ call reuses this one connection point until a remove_ method
            // takes away the last sink.
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tmp));
            // Holds one sink helper per successful add_ call, across all event kinds, in the order
            // they were added; remove_ methods scan it from the front, so the earliest matching
            // subscription is removed first.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Subscribes h to the help-context event by advising a new sink just for it. Nothing
        /// checks for duplicates, so adding the same delegate twice advises two sinks and keeps two
        /// list entries, and it takes two remove_OnHelpContext calls to undo that.
        /// </summary>
        public void add_OnHelpContext(_IVelnerioPlayerUIEvents_OnHelpContextEventHandler h) {
            // Every add_ and remove_ method locks on the same provider instance, so the null check
            // before Init and the list updates cannot interleave between threads.
            System.Threading.Monitor.Enter(this);
            try {
                // Lazy start: the first subscription of any kind, or the first one after
                // everything was removed, connects here.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Each subscription gets its own sink, so each has its own cookie and can be
                // unadvised without disturbing the others.
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                // The connection point returns a cookie that identifies this one advise, and
                // Unadvise later needs exactly that value. If Advise throws, the sink is never
                // added to the list.
                this.m_ConnectionPoint.Advise(s, out c);
                // The cookie is stored on the sink so that remove_OnHelpContext can find it
                // through the list.
                s.m_dwCookie = c;
                // Only the help-context slot is filled; the other event slots of this sink stay
                // null, and the remove_ methods for other kinds rely on that to skip it.
                s.m_OnHelpContextDelegate = h;
                // Added only after Advise has returned, so every entry in the list carries a
                // cookie from a completed advise.
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                // Released in finally, so an exception from Init or Advise does not leave the lock
                // held.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Undoes one add_OnHelpContext for a delegate equal to h. If nothing is subscribed, the
        /// list is null and the call does nothing; if h was never added, or was added only to
        /// another event, the loop finds no match and nothing changes.
        /// </summary>
        public void remove_OnHelpContext(_IVelnerioPlayerUIEvents_OnHelpContextEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                // A null list means no sink exists and m_ConnectionPoint is null as well, since
                // the two are set and cleared together, so there is nothing to unadvise.
                if ((this.m_aEventSinkHelpers != null)) {
                    // Count of all sinks of every event kind, taken before the removal; it decides
                    // below whether the connection point is still needed. For example, with three
                    // sinks cnt is 3, and removing one leaves two advised.
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        // The cast holds because only sink helpers are ever added to this list.
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Delegate equality compares target and method, so a new delegate made
                        // from the same instance method matches the one that was added. Sinks for
                        // other events have a null slot here and are passed over.
                        if (((s.m_OnHelpContextDelegate != null) 
                                    && s.m_OnHelpContextDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            // Uses the cookie that add_OnHelpContext stored on this sink.
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            // cnt is the count from before RemoveAt, so cnt > 1 means other sinks
                            // are still advised and the connection point has to stay. Leaving the
                            // loop here also matters because the list is now one shorter than cnt
                            // and the later entries have shifted down by one.
                            if ((cnt > 1)) {
                                break;
                            }
                            // Reached only when this sink was the only one (cnt was 1), so nothing
                            // else uses the connection point and its runtime callable wrapper is
                            // released.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            // Both fields return to null together; the next add_ call sees the
                            // null connection point and runs Init, which builds a new list.
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                // Runs whether or not a match was found and whether or not Unadvise threw.
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same steps as add_OnHelpContext, but the delegate goes into the play-position slot of
        /// the new sink. For example, if two help-context handlers are already advised, this call
        /// adds a third sink to the list and reuses the connection point instead of looking it up
        /// again.
        /// </summary>
        public void add_OnPlayPosition(_IVelnerioPlayerUIEvents_OnPlayPositionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnPlayPositionDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Looks only at the play-position slot of each sink. With one help-context sink and one
        /// play-position sink, cnt is 2, so removing the play-position handler unadvises its cookie
        /// and keeps the connection point for the other sink.
        /// </summary>
        public void remove_OnPlayPosition(_IVelnerioPlayerUIEvents_OnPlayPositionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnPlayPositionDelegate != null) 
                                    && s.m_OnPlayPositionDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            // Only the total sink count decides this, so a play-position handler
                            // can be the one whose removal releases the shared connection point.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Each call adds exactly one list entry and one advise, however many sinks already exist;
        /// a handler subscribed here and also through add_OnVDBPlayPosition2 is held by two
        /// separate sinks.
        /// </summary>
        public void add_OnVDBPlayPostion(_IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnVDBPlayPostionDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes only the first sink whose VDB play position slot equals h and then stops; a
        /// later sink holding an equal delegate stays advised until another call removes it.
        /// </summary>
        public void remove_OnVDBPlayPostion(_IVelnerioPlayerUIEvents_OnVDBPlayPostionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnVDBPlayPostionDelegate != null) 
                                    && s.m_OnVDBPlayPostionDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// If this is the first subscription, Init runs under the lock before Advise, so a second
        /// thread calling any add_ method at the same moment waits and then finds the connection
        /// point already set.
        /// </summary>
        public void add_OnRButtonUp(_IVelnerioPlayerUIEvents_OnRButtonUpEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnRButtonUpDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Example with one right-button-up sink and nothing else: cnt is 1, the sink is removed
        /// and unadvised, the cnt &gt; 1 break is skipped, the connection point is released and
        /// both fields are nulled.
        /// </summary>
        public void remove_OnRButtonUp(_IVelnerioPlayerUIEvents_OnRButtonUpEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnRButtonUpDelegate != null) 
                                    && s.m_OnRButtonUpDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            // With both fields null, every remove_ method returns at its null-list
                            // check until some add_ method runs Init again.
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The delegate is stored as given; a null h still advises a sink, but no
        /// remove_OnPlayerInitialized call can match it, because the loop skips null slots.
        /// </summary>
        public void add_OnPlayerInitialized(_IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnPlayerInitializedDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// A call made after everything was already removed finds a null list and returns without
        /// touching the connection point.
        /// </summary>
        public void remove_OnPlayerInitialized(_IVelnerioPlayerUIEvents_OnPlayerInitializedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnPlayerInitializedDelegate != null) 
                                    && s.m_OnPlayerInitializedDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Sinks of all kinds share one list, so a text-button subscription keeps the connection
        /// point alive even after every other handler has been removed.
        /// </summary>
        public void add_OnTextButton(_IVelnerioPlayerUIEvents_OnTextButtonEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnTextButtonDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The scan runs in insertion order. For example, if the same delegate was added at
        /// positions 0 and 2, this call removes position 0 and unadvises that cookie, leaving the
        /// sink at the later position advised.
        /// </summary>
        public void remove_OnTextButton(_IVelnerioPlayerUIEvents_OnTextButtonEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnTextButtonDelegate != null) 
                                    && s.m_OnTextButtonDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only the connection point is checked here, not the list, because Init assigns both and
        /// the remove_ methods clear both together.
        /// </summary>
        public void add_OnFullScreen(_IVelnerioPlayerUIEvents_OnFullScreenEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnFullScreenDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unadvise goes through m_ConnectionPoint, which is non-null here because a non-null list
        /// exists only after Init has assigned the connection point.
        /// </summary>
        public void remove_OnFullScreen(_IVelnerioPlayerUIEvents_OnFullScreenEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnFullScreenDelegate != null) 
                                    && s.m_OnFullScreenDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The cookie from Advise is the only link between this sink and the connection point; it
        /// is stored on the sink and passed unchanged to Unadvise by remove_OnRButtonClick.
        /// </summary>
        public void add_OnRButtonClick(_IVelnerioPlayerUIEvents_OnRButtonClickEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnRButtonClickDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Delegates added for other events never match here, because the check reads only the
        /// right-button-click slot of each sink.
        /// </summary>
        public void remove_OnRButtonClick(_IVelnerioPlayerUIEvents_OnRButtonClickEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnRButtonClickDelegate != null) 
                                    && s.m_OnRButtonClickDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The whole sequence (Init if needed, new sink, Advise, store cookie and delegate, add to
        /// list) runs under one lock, so other add_ and remove_ calls see the list either before or
        /// after this entry is added.
        /// </summary>
        public void add_OnPaneSelect(_IVelnerioPlayerUIEvents_OnPaneSelectEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnPaneSelectDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// With four sinks of mixed kinds, cnt is 4; removing the pane-select one leaves three,
        /// takes the cnt &gt; 1 branch, and m_ConnectionPoint stays as it is.
        /// </summary>
        public void remove_OnPaneSelect(_IVelnerioPlayerUIEvents_OnPaneSelectEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnPaneSelectDelegate != null) 
                                    && s.m_OnPaneSelectDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Each subscription costs one advise on the COM side: ten drop-camera handlers mean ten
        /// sinks and ten cookies, not one sink calling a combined delegate.
        /// </summary>
        public void add_OnDropCamera(_IVelnerioPlayerUIEvents_OnDropCameraEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnDropCameraDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The loop runs only while i &lt; cnt and exits right after its one removal, so it never
        /// reads an entry that RemoveAt has shifted.
        /// </summary>
        public void remove_OnDropCamera(_IVelnerioPlayerUIEvents_OnDropCameraEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnDropCameraDelegate != null) 
                                    && s.m_OnDropCameraDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Init is not repeated on later calls, because m_ConnectionPoint is set back to null only
        /// by a remove_ method that removed the last sink.
        /// </summary>
        public void add_OnAudioButton(_IVelnerioPlayerUIEvents_OnAudioButtonEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnAudioButtonDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Once the last sink is gone, the released connection point is not used again; a later
        /// add_ looks up a new one through the container stored at construction.
        /// </summary>
        public void remove_OnAudioButton(_IVelnerioPlayerUIEvents_OnAudioButtonEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnAudioButtonDelegate != null) 
                                    && s.m_OnAudioButtonDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// m_ConnectionPointContainer is never cleared, so after a full remove cycle this call can
        /// run Init again on the same container.
        /// </summary>
        public void add_OnTextIcon(_IVelnerioPlayerUIEvents_OnTextIconEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnTextIconDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// RemoveAt comes before Unadvise, so the sink is already out of the list when Unadvise is
        /// called; if Unadvise throws, the sink is not put back.
        /// </summary>
        public void remove_OnTextIcon(_IVelnerioPlayerUIEvents_OnTextIconEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnTextIconDelegate != null) 
                                    && s.m_OnTextIconDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stored in its own slot, separate from the one add_OnVDBPlayPostion uses, so the two
        /// subscriptions are tracked and removed independently.
        /// </summary>
        public void add_OnVDBPlayPosition2(_IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnVDBPlayPosition2Delegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matches only the second VDB play position slot; a handler added through
        /// add_OnVDBPlayPostion is not affected by this call.
        /// </summary>
        public void remove_OnVDBPlayPosition2(_IVelnerioPlayerUIEvents_OnVDBPlayPosition2EventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnVDBPlayPosition2Delegate != null) 
                                    && s.m_OnVDBPlayPosition2Delegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Example: starting from nothing, add_OnZoom runs Init, advises one sink, and the list
        /// holds one entry; a second add_OnZoom with another delegate advises again and the list
        /// holds two.
        /// </summary>
        public void add_OnZoom(_IVelnerioPlayerUIEvents_OnZoomEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnZoomDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Continuing that example, removing one zoom handler sees cnt 2 and keeps the connection
        /// point; removing the other then sees cnt 1 and releases it.
        /// </summary>
        public void remove_OnZoom(_IVelnerioPlayerUIEvents_OnZoomEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnZoomDelegate != null) 
                                    && s.m_OnZoomDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// If Init throws because the container has no matching connection point, no sink is
        /// created and the drop-live-camera handler is not subscribed.
        /// </summary>
        public void add_OnDropLiveCamera(_IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnDropLiveCameraDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Returns quietly whether or not h was found; the caller gets no sign that nothing was
        /// removed.
        /// </summary>
        public void remove_OnDropLiveCamera(_IVelnerioPlayerUIEvents_OnDropLiveCameraEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnDropLiveCameraDelegate != null) 
                                    && s.m_OnDropLiveCameraDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The lock object is the provider instance itself, so outside code that locks on this
        /// provider also holds up subscriptions.
        /// </summary>
        public void add_OnMouseAction(_IVelnerioPlayerUIEvents_OnMouseActionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnMouseActionDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// On the last removal, ReleaseComObject lowers the wrapper's reference count, and the
        /// fields are then nulled so that no remove_ method calls Unadvise through the released
        /// wrapper.
        /// </summary>
        public void remove_OnMouseAction(_IVelnerioPlayerUIEvents_OnMouseActionEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnMouseActionDelegate != null) 
                                    && s.m_OnMouseActionDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Follows the same order as the other add_ methods: connection point ready, sink advised,
        /// cookie and delegate stored, list updated last.
        /// </summary>
        public void add_OnMouseActivate(_IVelnerioPlayerUIEvents_OnMouseActivateEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnMouseActivateDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The list count, not the number of mouse-activate handlers, decides the release: with one
        /// mouse-activate sink and one zoom sink, cnt is 2 and the connection point survives.
        /// </summary>
        public void remove_OnMouseActivate(_IVelnerioPlayerUIEvents_OnMouseActivateEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnMouseActivateDelegate != null) 
                                    && s.m_OnMouseActivateDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The frame-details handler is held in a field of the sink, so the delegate and its target
        /// stay reachable for as long as the sink is in the list.
        /// </summary>
        public void add_OnFrameDetails(_IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnFrameDetailsDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Taking the entry out of the list drops the provider's reference to the sink, and
        /// Unadvise ends the connection point's use of it.
        /// </summary>
        public void remove_OnFrameDetails(_IVelnerioPlayerUIEvents_OnFrameDetailsEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnFrameDetailsDelegate != null) 
                                    && s.m_OnFrameDetailsDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Like the other add_ methods, this fills only one slot of the new sink, here the
        /// play-list slot, and shares the list and the connection point with every other event.
        /// </summary>
        public void add_OnPlayList(_IVelnerioPlayerUIEvents_OnPlayListEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                _IVelnerioPlayerUIEvents_SinkHelper s = new _IVelnerioPlayerUIEvents_SinkHelper();
                int c=0;
                this.m_ConnectionPoint.Advise(s, out c);
                s.m_dwCookie = c;
                s.m_OnPlayListDelegate = h;
                this.m_aEventSinkHelpers.Add(s);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// With the play-list sink as the only entry, cnt is 1 and this call tears down the
        /// connection, just as any other remove_ method does for the last sink.
        /// </summary>
        public void remove_OnPlayList(_IVelnerioPlayerUIEvents_OnPlayListEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt=this.m_aEventSinkHelpers.Count;
                    int i=0;
                    for (
                    ; (i < cnt); 
                    i = (i + 1)) {
                        _IVelnerioPlayerUIEvents_SinkHelper s = ((_IVelnerioPlayerUIEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((s.m_OnPlayListDelegate != null) 
                                    && s.m_OnPlayListDelegate.Equals(h))) {
                            // this is the delegate to remove. Unadvise, remove it from the list
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(s.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            // Okay, We removed the last callback. Null the events
                            // list so it's cleaned up.
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only casts and stores the container; no COM call to find a connection point happens
        /// until the first add_ call. An object that does not implement IConnectionPointContainer
        /// makes the cast throw here.
        /// </summary>
        public _IVelnerioPlayerUIEvents_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Reflection finds Object.Finalize, and invoking it dispatches virtually, so whatever
        /// Finalize override this instance has runs now. This method does not take the lock that
        /// the add_ and remove_ methods use.
        /// </summary>
        public void Dispose() {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(this, null);
            // Having run the finalization step by hand, the instance is taken off the finalization
            // queue so the garbage collector does not run it a second time.
            System.GC.SuppressFinalize(this);
        }
    }
}
