/*
 * Connects .NET event handlers to a COM object's event source, treating the wrapped object as a
 * connection point container. The first handler added looks up the connection point and creates
 * the sink list. Each handler then gets its own sink helper registered with the connection point.
 * Removing the last handler releases the connection point, so the next add starts over.
 */
namespace CommWrap
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class __CommWrapper_EventProvider : __CommWrapper_Event, IDisposable
    {
        IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per added handler. It is null until the first add and again after
        /// the last handler is removed.
        /// </summary>
        ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// A null value tells add_OnComm to run Init again.
        /// </summary>
        IConnectionPoint m_ConnectionPoint;

        // Constructor.
        public __CommWrapper_EventProvider(Object obj)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer) obj;
        }

        // Destructor.
        public void Dispose()
        {
            Finalize();
            GC.SuppressFinalize(this);
        }

        // Init event support - find the connection points.
        private void Init()
        {
            IConnectionPoint cp = null;
            Guid _g1 = new Guid(new byte[] { 0x57, 0x24, 0x3B, 0xC5, 0xE7, 0x5C, 0x73, 0x48, 0xAF, 0x1C, 0x41, 0x70, 0x93, 0x3C, 0x66, 0x72 });
            // Asks the container for the connection point of the outgoing interface identified by
            // this GUID.
            m_ConnectionPointContainer.FindConnectionPoint(ref _g1, out cp);
            m_ConnectionPoint = (IConnectionPoint) cp;
            m_aEventSinkHelpers = new ArrayList();
        }

        public void add_OnComm(__CommWrapper_OnCommEventHandler handler)
        {
            // Always go through this method to ensure multi-threaded correctness.
            lock (this)
            {

                // Init the first time we hit this function.
                if (m_ConnectionPoint == null)
                    Init();
                __CommWrapper_SinkHelper _CommWrapper_SinkHelper = new __CommWrapper_SinkHelper();
                int dwCookie;
                // Registers a new sink for every add, so adding one handler twice gives two
                // separate registrations.
                m_ConnectionPoint.Advise(_CommWrapper_SinkHelper, out dwCookie);
                // The cookie returned by Advise is kept because remove_OnComm needs it for
                // Unadvise.
                _CommWrapper_SinkHelper.m_dwCookie = dwCookie;
                _CommWrapper_SinkHelper.m_OnCommDelegate = handler;
                m_aEventSinkHelpers.Add(_CommWrapper_SinkHelper);
            } // lock (this)
        }

        public void remove_OnComm(__CommWrapper_OnCommEventHandler handler)
        {
            // always go through this method to ensure thread correctness.
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; index++)
                    {
                        __CommWrapper_SinkHelper _CommWrapper_SinkHelper = (__CommWrapper_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the first matching helper is removed per call, so a handler added
                        // twice needs two removals.
                        if (_CommWrapper_SinkHelper.m_OnCommDelegate != null && _CommWrapper_SinkHelper.m_OnCommDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(_CommWrapper_SinkHelper.m_dwCookie);
                            // count was read before RemoveAt, so a count of 1 means the list is
                            // now empty.
                            if (count == 1)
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
        }
    }
}
