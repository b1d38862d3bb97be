/*
 * Connects a column's COM connection-point events to .NET delegates for two events, DataChanged
 * and WillChangeData. The constructor only keeps the event source as a connection-point container,
 * and the first add calls Init to find the connection point and create the helper list. Each add
 * advises a new sink helper that carries one delegate, and each remove unadvises the first helper
 * whose delegate matches. When the last helper goes, the connection point is released and both
 * fields go back to null. All add and remove calls lock this object.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;

namespace RDO
{
    internal  sealed partial class rdoColumnEvents_EventProvider : RDO.rdoColumnEvents_Event, IDisposable 
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per added handler; it is null before the first add and again after
        /// the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means the connection point was not looked up yet or has been released; the add
        /// methods test it to decide whether to call Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        void Init()
        {
            IConnectionPoint tmp = null;
            // Interface id of the event source's outgoing interface, passed by ref as
            // FindConnectionPoint requires.
            Guid tmp2 = new Guid(new byte[] { 0xc0, 0xdf, 0x39, 0x8b, 0x47, 0x36, 0xcf, 0x11, 0x81, 0x4a, 0x00, 0xaa, 0x00, 0xa4, 0x0c, 0x25 });

            m_ConnectionPointContainer.FindConnectionPoint(ref tmp2, out tmp);

            m_ConnectionPoint = (IConnectionPoint)tmp;

            // Created together with the connection point, so the two are set and cleared as a
            // pair.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_DataChanged(rdoColumnEvents_DataChangedEventHandler handler)
        {
            lock (this)
            {
                // The connection point is looked up only when a handler is first added.
                if (m_ConnectionPoint == null)
                    Init();
                rdoColumnEvents_SinkHelper sinkHelper = new rdoColumnEvents_SinkHelper();
                int cookie = 0;
                // Advise connects the sink to the source and returns the cookie that Unadvise
                // needs later to disconnect this exact sink.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DataChangedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        public void remove_DataChanged(rdoColumnEvents_DataChangedEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;

                // count is read before any removal, so count == 1 below means the list held only
                // the removed helper and is now empty.
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        rdoColumnEvents_SinkHelper helper = (rdoColumnEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Delegate equality compares target and method, and only the first match
                        // is removed. Example: adding the same handler twice makes two helpers,
                        // and one remove leaves one.
                        if (helper.m_DataChangedDelegate != null && helper.m_DataChangedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // Example: one handler added and then removed gives count 1, so
                                // the point is released and both fields are nulled, and the next
                                // add calls Init again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;

                    } while (index < count);
                }
            }
        }

        public void add_WillChangeData(rdoColumnEvents_WillChangeDataEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoColumnEvents_SinkHelper sinkHelper = new rdoColumnEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_WillChangeDataDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        public void remove_WillChangeData(rdoColumnEvents_WillChangeDataEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;

                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        rdoColumnEvents_SinkHelper helper = (rdoColumnEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches on the WillChangeData delegate only; helpers that carry just a
                        // DataChanged delegate are skipped.
                        if (helper.m_WillChangeDataDelegate != null && helper.m_WillChangeDataDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;

                    } while (index < count);
                }
            }
        }

        public  rdoColumnEvents_EventProvider(Object container)
        {
            // The cast throws if the container does not implement IConnectionPointContainer; no
            // COM call happens until the first add.
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Finalize();
            // Tells the garbage collector not to finalize this object, since Finalize has already
            // been called.
            System.GC.SuppressFinalize(this);
        }
        #endregion
    }
}
