/*
 * Declares the COM event surface of RDO and ties each source interface to an event provider. A
 * connection point calls the methods of a source interface such as rdoConnectionEvents on each
 * advised sink. The delegates mirror those methods one for one, and client code subscribes to the
 * matching events on the *_Event interfaces. Each provider implements its *_Event interface
 * explicitly, forwarding every add and remove to its add_/remove_ methods. It tears down through
 * Finalize, which unadvises each sink helper's cookie and then releases the connection point
 * through EventSinks.Release.
 */
namespace RDO
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    // The pieces of the RDO interop assembly that the sink helpers and event providers use:
    // the event source interfaces (what a connection point calls on a sink), the delegates,
    // the *_Event interfaces that the providers implement, and the objects the events pass.
    // Each source interface carries the interface ID that its provider's Init looks up.

    /// <summary>
    /// An RDO query, handed to the connection events. Nothing here reads it.
    /// </summary>
    public interface rdoQuery
    {
    }

    /// <summary>
    /// An RDO connection, handed to WillAssociate. Nothing here reads it.
    /// </summary>
    public interface rdoConnection
    {
    }

    /// <summary>
    /// Source interface for environment transaction callbacks. The Guid attribute gives the
    /// interface ID under which a connection point container looks up the matching point, so it has
    /// to equal the ID the event source advertises.
    /// </summary>
    [Guid("8B39DFBC-3647-11CF-814A-00AA00A40C25")]
    public interface rdoEnvironmentEvents
    {
        void BeginTrans();
        void CommitTrans();
        void RollbackTrans();
    }

    /// <summary>
    /// Engine source interface with a single parameterless callback, InfoMessage, so its sink
    /// carries no data back to the caller.
    /// </summary>
    [Guid("EE008643-64A8-11CE-920F-08002B369A33")]
    public interface rdoEngineEvents
    {
        void InfoMessage();
    }

    /// <summary>
    /// Connection source interface. ConnectString, Options and Cancel are passed by ref, so a value
    /// the sink assigns is what the caller reads afterwards; the tests rely on this when a
    /// WillExecute handler sets Cancel to true and the raiser sees it.
    /// </summary>
    [Guid("8B39DFBD-3647-11CF-814A-00AA00A40C25")]
    public interface rdoConnectionEvents
    {
        void BeforeConnect(ref string ConnectString, ref object Options);
        void Connect(bool connected);
        void Disconnect();
        void QueryComplete(rdoQuery Query, bool sucess);
        void QueryTimeout(rdoQuery Query, ref bool Cancel);
        void WillExecute(rdoQuery Query, ref bool Cancel);
    }

    /// <summary>
    /// Column source interface. In WillChangeData both Value and Cancel are by ref, so a handler
    /// can write back either argument to the code that raised the callback.
    /// </summary>
    [Guid("8B39DFC0-3647-11CF-814A-00AA00A40C25")]
    public interface rdoColumnEvents
    {
        void DataChanged();
        void WillChangeData(ref object Value, ref bool Cancel);
    }

    /// <summary>
    /// Resultset source interface, the largest here with eight callbacks. Only WillAssociate,
    /// WillDissociate and WillUpdateRows take a by-ref argument a handler can overwrite;
    /// WillAssociate's connection argument is passed by value.
    /// </summary>
    [Guid("8B39DFBF-3647-11CF-814A-00AA00A40C25")]
    public interface rdoResultsetEvents
    {
        void Associate();
        void ResultsChanged();
        void Dissociate();
        void RowStatusChanged();
        void RowCurrencyChange();
        void WillAssociate(rdoConnection connecion, ref bool cancel);
        void WillDissociate(ref bool cancel);
        void WillUpdateRows(ref short reason);
    }

    /// <summary>
    /// One delegate per source-interface method, named interface_method and matching that method's
    /// parameter list, every ref included. Changing a source method's signature means changing its
    /// delegate and the event that uses it in step.
    /// </summary>
    public delegate void rdoEnvironmentEvents_BeginTransEventHandler();
    public delegate void rdoEnvironmentEvents_CommitTransEventHandler();
    public delegate void rdoEnvironmentEvents_RollbackTransEventHandler();
    public delegate void rdoEngineEvents_InfoMessageEventHandler();
    public delegate void rdoConnectionEvents_BeforeConnectEventHandler(ref string ConnectString, ref object Options);
    public delegate void rdoConnectionEvents_ConnectEventHandler(bool connected);
    public delegate void rdoConnectionEvents_DisconnectEventHandler();
    public delegate void rdoConnectionEvents_QueryCompleteEventHandler(rdoQuery Query, bool sucess);
    public delegate void rdoConnectionEvents_QueryTimeoutEventHandler(rdoQuery Query, ref bool Cancel);
    public delegate void rdoConnectionEvents_WillExecuteEventHandler(rdoQuery Query, ref bool Cancel);
    public delegate void rdoColumnEvents_DataChangedEventHandler();
    public delegate void rdoColumnEvents_WillChangeDataEventHandler(ref object Value, ref bool Cancel);
    public delegate void rdoResultsetEvents_AssociateEventHandler();
    public delegate void rdoResultsetEvents_ResultsChangedEventHandler();
    public delegate void rdoResultsetEvents_DissociateEventHandler();
    public delegate void rdoResultsetEvents_RowStatusChangedEventHandler();
    public delegate void rdoResultsetEvents_RowCurrencyChangeEventHandler();
    public delegate void rdoResultsetEvents_WillAssociateEventHandler(rdoConnection connecion, ref bool cancel);
    public delegate void rdoResultsetEvents_WillDissociateEventHandler(ref bool cancel);
    public delegate void rdoResultsetEvents_WillUpdateRowsEventHandler(ref short reason);

    /// <summary>
    /// Subscription side of rdoEnvironmentEvents: one event per source method, typed by the
    /// matching delegate. Providers implement these explicitly, so callers reach the events only
    /// through a reference of the interface type, as the tests do.
    /// </summary>
    public interface rdoEnvironmentEvents_Event
    {
        event rdoEnvironmentEvents_BeginTransEventHandler BeginTrans;
        event rdoEnvironmentEvents_CommitTransEventHandler CommitTrans;
        event rdoEnvironmentEvents_RollbackTransEventHandler RollbackTrans;
    }

    public interface rdoEngineEvents_Event
    {
        event rdoEngineEvents_InfoMessageEventHandler InfoMessage;
    }

    public interface rdoConnectionEvents_Event
    {
        event rdoConnectionEvents_BeforeConnectEventHandler BeforeConnect;
        event rdoConnectionEvents_ConnectEventHandler Connect;
        event rdoConnectionEvents_DisconnectEventHandler Disconnect;
        event rdoConnectionEvents_QueryCompleteEventHandler QueryComplete;
        event rdoConnectionEvents_QueryTimeoutEventHandler QueryTimeout;
        event rdoConnectionEvents_WillExecuteEventHandler WillExecute;
    }

    public interface rdoColumnEvents_Event
    {
        event rdoColumnEvents_DataChangedEventHandler DataChanged;
        event rdoColumnEvents_WillChangeDataEventHandler WillChangeData;
    }

    /// <summary>
    /// Eight events, one per rdoResultsetEvents method. A subscriber attaches only to the ones it
    /// needs; the resultset test attaches only WillUpdateRows while Associate is also raised.
    /// </summary>
    public interface rdoResultsetEvents_Event
    {
        event rdoResultsetEvents_AssociateEventHandler Associate;
        event rdoResultsetEvents_ResultsChangedEventHandler ResultsChanged;
        event rdoResultsetEvents_DissociateEventHandler Dissociate;
        event rdoResultsetEvents_RowStatusChangedEventHandler RowStatusChanged;
        event rdoResultsetEvents_RowCurrencyChangeEventHandler RowCurrencyChange;
        event rdoResultsetEvents_WillAssociateEventHandler WillAssociate;
        event rdoResultsetEvents_WillDissociateEventHandler WillDissociate;
        event rdoResultsetEvents_WillUpdateRowsEventHandler WillUpdateRows;
    }

    // The other half of each partial provider: its events, joined to the add_/remove_ methods,
    // and the Finalize that Dispose calls, which unadvises every sink still advised.

    internal sealed partial class rdoEnvironmentEvents_EventProvider
    {
        /// <summary>
        /// Explicit event implementation: += and -= on an rdoEnvironmentEvents_Event reference go
        /// straight to add_BeginTrans and remove_BeginTrans, and nothing here stores a delegate
        /// itself.
        /// </summary>
        event rdoEnvironmentEvents_BeginTransEventHandler rdoEnvironmentEvents_Event.BeginTrans { add { add_BeginTrans(value); } remove { remove_BeginTrans(value); } }
        event rdoEnvironmentEvents_CommitTransEventHandler rdoEnvironmentEvents_Event.CommitTrans { add { add_CommitTrans(value); } remove { remove_CommitTrans(value); } }
        event rdoEnvironmentEvents_RollbackTransEventHandler rdoEnvironmentEvents_Event.RollbackTrans { add { add_RollbackTrans(value); } remove { remove_RollbackTrans(value); } }

        /// <summary>
        /// Teardown runs under lock(this), so it happens as one step against any other code that
        /// locks the same provider. The order matters: Unadvise needs the connection point, so the
        /// point is released only after every cookie has been handed back.
        /// </summary>
        private void Finalize()
        {
            lock (this)
            {
                // Nothing was connected, or teardown already ran; the nulling at the end of this
                // method makes any later call return here, so a second call does nothing.
                if (m_ConnectionPoint == null)
                    return;
                // m_dwCookie is the value Advise returned for that helper. Handing it back
                // detaches exactly that sink, as the test Point shows by removing the entry under
                // that key.
                foreach (rdoEnvironmentEvents_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Released only after the loop; when the point came through COM, releasing it
                // first would leave the Unadvise calls working on an already released object.
                EventSinks.Release(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Cleared together with the point, so no helper cookie outlives the point it was
                // issued by.
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class rdoEngineEvents_EventProvider
    {
        event rdoEngineEvents_InfoMessageEventHandler rdoEngineEvents_Event.InfoMessage { add { add_InfoMessage(value); } remove { remove_InfoMessage(value); } }

        /// <summary>
        /// Same teardown as the environment provider, over rdoEngineEvents_SinkHelper cookies; the
        /// five copies of this method are kept identical, so change them together.
        /// </summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (rdoEngineEvents_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                EventSinks.Release(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class rdoConnectionEvents_EventProvider
    {
        /// <summary>
        /// Six connection events, each forwarded to its add_/remove_ pair in the same way as the
        /// environment provider.
        /// </summary>
        event rdoConnectionEvents_BeforeConnectEventHandler rdoConnectionEvents_Event.BeforeConnect { add { add_BeforeConnect(value); } remove { remove_BeforeConnect(value); } }
        event rdoConnectionEvents_ConnectEventHandler rdoConnectionEvents_Event.Connect { add { add_Connect(value); } remove { remove_Connect(value); } }
        event rdoConnectionEvents_DisconnectEventHandler rdoConnectionEvents_Event.Disconnect { add { add_Disconnect(value); } remove { remove_Disconnect(value); } }
        event rdoConnectionEvents_QueryCompleteEventHandler rdoConnectionEvents_Event.QueryComplete { add { add_QueryComplete(value); } remove { remove_QueryComplete(value); } }
        event rdoConnectionEvents_QueryTimeoutEventHandler rdoConnectionEvents_Event.QueryTimeout { add { add_QueryTimeout(value); } remove { remove_QueryTimeout(value); } }
        event rdoConnectionEvents_WillExecuteEventHandler rdoConnectionEvents_Event.WillExecute { add { add_WillExecute(value); } remove { remove_WillExecute(value); } }

        /// <summary>
        /// Identical teardown, iterating rdoConnectionEvents_SinkHelper; the lock, the early return
        /// and the release order matter here for the same reasons.
        /// </summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (rdoConnectionEvents_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                EventSinks.Release(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class rdoColumnEvents_EventProvider
    {
        /// <summary>
        /// Both column events forward to their add_/remove_ pairs like the other providers.
        /// </summary>
        event rdoColumnEvents_DataChangedEventHandler rdoColumnEvents_Event.DataChanged { add { add_DataChanged(value); } remove { remove_DataChanged(value); } }
        event rdoColumnEvents_WillChangeDataEventHandler rdoColumnEvents_Event.WillChangeData { add { add_WillChangeData(value); } remove { remove_WillChangeData(value); } }

        /// <summary>
        /// Same teardown over rdoColumnEvents_SinkHelper cookies.
        /// </summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (rdoColumnEvents_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                EventSinks.Release(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class rdoResultsetEvents_EventProvider
    {
        /// <summary>
        /// All eight resultset events forward to their add_/remove_ pairs in the same pattern.
        /// </summary>
        event rdoResultsetEvents_AssociateEventHandler rdoResultsetEvents_Event.Associate { add { add_Associate(value); } remove { remove_Associate(value); } }
        event rdoResultsetEvents_ResultsChangedEventHandler rdoResultsetEvents_Event.ResultsChanged { add { add_ResultsChanged(value); } remove { remove_ResultsChanged(value); } }
        event rdoResultsetEvents_DissociateEventHandler rdoResultsetEvents_Event.Dissociate { add { add_Dissociate(value); } remove { remove_Dissociate(value); } }
        event rdoResultsetEvents_RowStatusChangedEventHandler rdoResultsetEvents_Event.RowStatusChanged { add { add_RowStatusChanged(value); } remove { remove_RowStatusChanged(value); } }
        event rdoResultsetEvents_RowCurrencyChangeEventHandler rdoResultsetEvents_Event.RowCurrencyChange { add { add_RowCurrencyChange(value); } remove { remove_RowCurrencyChange(value); } }
        event rdoResultsetEvents_WillAssociateEventHandler rdoResultsetEvents_Event.WillAssociate { add { add_WillAssociate(value); } remove { remove_WillAssociate(value); } }
        event rdoResultsetEvents_WillDissociateEventHandler rdoResultsetEvents_Event.WillDissociate { add { add_WillDissociate(value); } remove { remove_WillDissociate(value); } }
        event rdoResultsetEvents_WillUpdateRowsEventHandler rdoResultsetEvents_Event.WillUpdateRows { add { add_WillUpdateRows(value); } remove { remove_WillUpdateRows(value); } }

        /// <summary>
        /// Same teardown over rdoResultsetEvents_SinkHelper cookies, the last of the five copies.
        /// </summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (rdoResultsetEvents_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                EventSinks.Release(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Shared by all five providers' Finalize, so the rule for releasing a connection point lives
    /// in one place.
    /// </summary>
    internal static class EventSinks
    {
        /// <summary>
        /// A connection point that came through COM is released; a managed one (there is no COM
        /// here) has nothing to release.
        /// </summary>
        internal static void Release(IConnectionPoint point)
        {
            // Marshal.ReleaseComObject throws ArgumentException for an object that is not a COM
            // object, so managed connection points, such as those in the tests, are skipped rather
            // than passed on.
            if (Marshal.IsComObject(point))
                Marshal.ReleaseComObject(point);
        }
    }
}
