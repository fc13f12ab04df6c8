/*
 * Connects .NET delegates to a COM connection point: each handler added to OnTimer gets its own
 * sink object, which is advised on the connection point, and the returned cookie is kept so the
 * sink can be unadvised later. The connection point is looked up from the container given to the
 * constructor, but only on the first add. It is released when the last sink is removed or on
 * Dispose. Adding, removing and Dispose all lock the instance, so the sink list and the connection
 * point always change together.
 */
using System;

namespace ValroRix
{
    internal sealed class _IVelnerioTimerEvents_EventProvider : _IVelnerioTimerEvents_Event, System.IDisposable
    {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        private System.Collections.ArrayList m_aEventSinkHelpers;

        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the event interface whose id is built from the byte
        /// array, and starts an empty sink list; a fresh lookup happens after the point has been
        /// released and set to null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            System.Guid IID_Event = new System.Guid(new byte[] { (byte)169, (byte)164, (byte)115, (byte)192, (byte)153, (byte)136, (byte)210, (byte)17, (byte)179, (byte)146, (byte)0, 
            (byte)160, (byte)36, (byte)13, (byte)102, (byte)83 });
            m_ConnectionPointContainer.FindConnectionPoint(ref IID_Event, out tempConnectionPoint);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tempConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_OnTimer(_IVelnerioTimerEvents_OnTimerEventHandler eventHandler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A null connection point means none has been looked up yet, or the last one was
                // released, so it is found again here.
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _IVelnerioTimerEvents_SinkHelper eventSinkHelper = new _IVelnerioTimerEvents_SinkHelper();
                int tempCookie;
                // Advise hands back a cookie that must be stored with the sink; without it,
                // Unadvise in remove_OnTimer or Dispose cannot detach this sink.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out tempCookie);
                eventSinkHelper.m_dwCookie = tempCookie;
                eventSinkHelper.m_OnTimerDelegate = eventHandler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_OnTimer(_IVelnerioTimerEvents_OnTimerEventHandler eventHandler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int len = m_aEventSinkHelpers.Count;
                    // Only the first sink whose delegate equals the handler is removed, so a
                    // handler added twice needs two removals.
                    for(int i = 0; i < len; i++)
                    {
                        _IVelnerioTimerEvents_SinkHelper sinkHelper = (_IVelnerioTimerEvents_SinkHelper) m_aEventSinkHelpers[i];
                        if (sinkHelper.m_OnTimerDelegate != null && sinkHelper.m_OnTimerDelegate.Equals(eventHandler) == true)
                        {
                            // Removing inside the loop is fine because every path breaks right
                            // after it.
                            m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // With more than one sink before removal, others still listen, so the
                            // connection point stays; removing the only sink releases it and
                            // clears the list.
                            if (len > 1)
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public _IVelnerioTimerEvents_EventProvider(System.Object connectionPointContainer) 
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
        }

        public void Dispose()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The sinks are unadvised only while a connection point exists; after the last
                // removal or an earlier Dispose, nothing is left to do.
                if (m_ConnectionPoint != null)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        foreach (_IVelnerioTimerEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            System.GC.SuppressFinalize(this);
        }
    }
}
