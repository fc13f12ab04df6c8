/*
 * Routes three kinds of COM event (RemoteDiscoveryDone, LocalDiscoveryDone, NewZerverDiscovered)
 * to .NET delegates through a connection point of the parent object. The constructor only stores
 * the parent as a connection point container. The first add_ call runs Init, which looks up the
 * connection point and creates the sink list. Each add_ advises a fresh sink helper holding one
 * delegate and its cookie, and each remove_ unadvises the matching sink. All three events share
 * one list and one connection point, which is released when the last sink of any kind is removed,
 * and every add and remove holds the lock on this instance.
 */
namespace cylaZa
{
    using System;
    using System.Collections;
    using ConnectionPointCookie = System.Runtime.InteropServices.ComTypes.IConnectionPointContainer;
    using System.Runtime.InteropServices.ComTypes;
    using System.Runtime.InteropServices;
    using IConnectionPoint = System.Runtime.InteropServices.ComTypes.IConnectionPoint;

    internal sealed partial class __Discovery_Ctrl_EventProvider : __Discovery_Ctrl_Event, IDisposable
    {
        
        /// <summary>
        /// The parent cast to IConnectionPointContainer, despite the alias name; it is set once in
        /// the constructor and read only by Init.
        /// </summary>
        private ConnectionPointCookie m_ConnectionPointContainer;
        
        /// <summary>
        /// Sinks for all three events in advise order; null before the first add and again after
        /// the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add_ and again after the last sink is removed; the add_ methods
        /// test it to decide whether to call Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint tmpConnectionPoint = null;
            // Interface ID of the outgoing event interface requested from the container; every
            // sink helper is advised on the connection point it returns.
            Guid tmpIID = new Guid(0x8a9529a3, 0x9669, 0x4bf3, 150, 0xb2, 0xe7, 0xc0, 200, 0x56, 0x59, 0xb1);
            // FindConnectionPoint throws a COMException if the container does not support this
            // interface ID, which leaves both fields unset.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = ((IConnectionPoint)(tmpConnectionPoint));
            // A new empty list replaces any earlier one, which is why Init runs only while
            // m_ConnectionPoint is null.
            m_aEventSinkHelpers = new ArrayList();
        }

        public void add_RemoteDiscoveryDone(__Discovery_Ctrl_RemoteDiscoveryDoneEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    // This lazy setup also runs again after the last remove_ has released the
                    // connection point.
                    Init();
                }
                __Discovery_Ctrl_SinkHelper tmpSinkHelper = new __Discovery_Ctrl_SinkHelper();
                int tmpCookie = 0;
                // Each handler gets its own sink and cookie, so adding the same delegate twice
                // advises two separate sinks.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_RemoteDiscoveryDoneDelegate = handler;
                // The sink is stored only after Advise succeeds; if Advise throws, nothing is
                // added and finally still releases the lock.
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_RemoteDiscoveryDone(__Discovery_Ctrl_RemoteDiscoveryDoneEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    // This is the count before removal, taken over the sinks of all three events;
                    // it is compared below to tell whether this is the last sink.
                    int iCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < iCount); i = (i + 1))
                    {
                        __Discovery_Ctrl_SinkHelper tmpSinkHelper = ((__Discovery_Ctrl_SinkHelper)(m_aEventSinkHelpers[i]));
                        // Only sinks whose delegate field for this event is set can match; the
                        // first equal one is removed and the loop stops, so one remove undoes one
                        // add.
                        if (((tmpSinkHelper.m_RemoteDiscoveryDoneDelegate != null) 
                                    && tmpSinkHelper.m_RemoteDiscoveryDoneDelegate.Equals(handler)))
                        {
							m_aEventSinkHelpers.RemoveAt(i);
                            // Unadvise uses the cookie that was stored when the sink was advised.
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: one sink each for two events. Removing the first gives
                            // iCount 2, so the connection stays. Removing the other then gives
                            // iCount 1 and takes the else branch.
                            if ((iCount > 1))
                            {
								break;
                            }
                            else
                            {
                                // Releasing the connection point and nulling both fields returns
                                // the provider to its unconnected state, so the next add_ calls
                                // Init again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void add_LocalDiscoveryDone(__Discovery_Ctrl_LocalDiscoveryDoneEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Discovery_Ctrl_SinkHelper tmpSinkHelper = new __Discovery_Ctrl_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only this event's delegate field is set here, which is the field
                // remove_LocalDiscoveryDone matches on.
                tmpSinkHelper.m_LocalDiscoveryDoneDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_LocalDiscoveryDone(__Discovery_Ctrl_LocalDiscoveryDoneEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // A remove before any add, or for a handler that was never added, changes nothing.
                if ((m_aEventSinkHelpers != null))
                {
                    int iCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < iCount); i = (i + 1))
                    {
                        __Discovery_Ctrl_SinkHelper tmpSinkHelper = ((__Discovery_Ctrl_SinkHelper)(m_aEventSinkHelpers[i]));
                        if (((tmpSinkHelper.m_LocalDiscoveryDoneDelegate != null) 
                                    && tmpSinkHelper.m_LocalDiscoveryDoneDelegate.Equals(handler)))
                        {
							m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // This follows the same last-sink rule as remove_RemoteDiscoveryDone:
                            // the shared connection point is released only when iCount was 1,
                            // counting sinks of every event.
                            if ((iCount > 1))
                            {
                                break;
							}
							else
							{
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void add_NewZerverDiscovered(__Discovery_Ctrl_NewZerverDiscoveredEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                __Discovery_Ctrl_SinkHelper tmpSinkHelper = new __Discovery_Ctrl_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only the NewZerverDiscovered delegate is set, so only remove_NewZerverDiscovered
                // can find this sink.
                tmpSinkHelper.m_NewZerverDiscoveredDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_NewZerverDiscovered(__Discovery_Ctrl_NewZerverDiscoveredEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int iCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < iCount); i = (i + 1))
                    {
                        __Discovery_Ctrl_SinkHelper tmpSinkHelper = ((__Discovery_Ctrl_SinkHelper)(m_aEventSinkHelpers[i]));
                        if (((tmpSinkHelper.m_NewZerverDiscoveredDelegate != null) 
                                    && tmpSinkHelper.m_NewZerverDiscoveredDelegate.Equals(handler)))
                        {
							m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // A sink of another event type still in the list keeps iCount above 1,
                            // so the connection point stays advised for it.
                            if ((iCount > 1))
                            {
                                break;
                            }
                            else
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public __Discovery_Ctrl_EventProvider(object pParent)
        {
            // The constructor only stores the parent; no COM call is made until the first add_.
            m_ConnectionPointContainer = ((ConnectionPointCookie)(pParent));
        }

        // Implement IDisposable.
        public void Dispose()
        {
            // Finalize is looked up on object and invoked on this instance by reflection;
            // SuppressFinalize then keeps the collector from running it a second time.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
