/*
 * Turns a resultset's COM connection-point events into calls on .NET delegates for eight events.
 * rdoResultsetEvents_SinkHelper is the COM-visible sink: each instance has a cookie and a delegate
 * field for every event, but the provider fills only one, so each sink forwards a single event and
 * ignores the rest. rdoResultsetEvents_EventProvider keeps the container, the connection point and
 * the list of advised sinks. The first add finds the connection point through Init, every add
 * advises a new sink, and each remove unadvises the first matching sink. Removing the last sink
 * releases the connection point and resets the state.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;

namespace RDO
{ 
    using System.Security;
	/// <summary>
	/// RDO event sink helper class for rdoResultsetEvents.
	/// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public  sealed class rdoResultsetEvents_SinkHelper : RDO.rdoResultsetEvents 
	{
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_AssociateEventHandler m_AssociateDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_ResultsChangedEventHandler m_ResultsChangedDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_DissociateEventHandler m_DissociateDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_RowStatusChangedEventHandler m_RowStatusChangedDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_RowCurrencyChangeEventHandler m_RowCurrencyChangeDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_WillAssociateEventHandler m_WillAssociateDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_WillDissociateEventHandler m_WillDissociateDelegate;
		/// <summary>
		/// Store Event Delegate Data.
		/// </summary>
		public rdoResultsetEvents_WillUpdateRowsEventHandler m_WillUpdateRowsDelegate;
		/// <summary>
		///  Store Connection Point Cookie.
		/// </summary>
		public int  m_dwCookie;

        /// <summary>
		/// Handle Associate event.
		/// </summary>
		public void Associate()
		{
            // Each event method forwards only if its delegate is set; a sink made for another
            // event has this field null, so the call does nothing.
            if (m_AssociateDelegate != null)
                m_AssociateDelegate();
		}
		/// <summary>
		/// Handle ResultsChanged event.
		/// </summary>
		public void ResultsChanged()
		{
            // Parameterless events pass no data, so the handler learns only that the event fired.
            if (m_ResultsChangedDelegate != null)
                m_ResultsChangedDelegate();
		}
		/// <summary>
		/// Handle Dissociate event.
		/// </summary>
		public void Dissociate()
		{
            // Same null check as the other events, because most sinks carry a delegate for a
            // different event.
            if (m_DissociateDelegate != null)
                m_DissociateDelegate();
		}
		/// <summary>
		/// Handle RowStatusChanged event.
		/// </summary>
		public void RowStatusChanged()
		{
            // Forwards only for a sink made by add_RowStatusChanged; every other sink leaves this
            // field null.
            if (m_RowStatusChangedDelegate != null)
                m_RowStatusChangedDelegate();

		}
		/// <summary>
		/// Handle RowCurrencyChange event.
		/// </summary>
		public void RowCurrencyChange()
		{
            // Forwards only for a sink made by add_RowCurrencyChange; on any other sink this call
            // does nothing.
            if (m_RowCurrencyChangeDelegate != null)
                m_RowCurrencyChangeDelegate();

		}
		/// <summary>
		/// Handle WillAssociate event.
		/// </summary>
        public void WillAssociate( RDO.rdoConnection connecion, ref bool cancel )
		{
            // Both arguments pass straight through. Because cancel is by ref, a value the handler
            // writes is what the COM source sees after this method returns.
            if (m_WillAssociateDelegate != null)
                m_WillAssociateDelegate(connecion, ref cancel);
		}
		/// <summary>
		/// Handle WillDissociate event.
		/// </summary>
		public void WillDissociate( ref bool cancel )
		{
            // Same by-ref pass-through of cancel as WillAssociate, with no connection argument.
            if (m_WillDissociateDelegate != null)
                m_WillDissociateDelegate(ref cancel);
		}
		/// <summary>
		/// Handle WillUpdateRows event.
		/// </summary>
		public void WillUpdateRows( ref System.Int16 reason )
		{
            // reason is a 16-bit value passed by ref, so whatever the handler writes goes back to
            // the caller of this sink.
            if (m_WillUpdateRowsDelegate != null)
                m_WillUpdateRowsDelegate(ref reason);
		}
		/// <summary>
		/// Constructor for rdoResultsetEvents_SinkHelper. 
		/// </summary>
        internal rdoResultsetEvents_SinkHelper()
		{
			// Cookie 0 stays until the provider stores the value that Advise returns.
			m_dwCookie = 0;
			// Every delegate starts null; the provider then sets just the one for the event being
			// added.
			m_AssociateDelegate = null;
			m_ResultsChangedDelegate = null;
			m_DissociateDelegate = null;
			m_RowStatusChangedDelegate = null;
			m_RowCurrencyChangeDelegate = null;
			m_WillAssociateDelegate = null;
			m_WillDissociateDelegate = null;
			m_WillUpdateRowsDelegate = null;
		}
	}

    internal  sealed partial class rdoResultsetEvents_EventProvider : RDO.rdoResultsetEvents_Event, IDisposable 
	{
		#region Helper Class
		// ConnectionPointContainer object.
		private IConnectionPointContainer m_ConnectionPointContainer;
                               
		// ArrayList for helper class rdoResultsetEvents_SinkHelper. 
		private System.Collections.ArrayList m_aEventSinkHelpers;

		// IConnectionPoint.
		private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the connection point and creates the sink helper list.
        /// </summary>
        private void Init()
		{
            // Receives the connection point through FindConnectionPoint's out parameter.
            IConnectionPoint tmp = null;
            // Interface id of the resultset event interface, built from 16 bytes in Guid
            // byte-array order and passed by ref.
            Guid tmp2 = new Guid(new byte[] { 0xbF, 0xdF, 57, 139, 71, 54, 207, 17, 129, 74, 0, 170, 0, 164, 12, 37 });

            m_ConnectionPointContainer.FindConnectionPoint(ref tmp2, out tmp);
            m_ConnectionPoint = (IConnectionPoint)tmp;
            // Created with the connection point, so a non-null connection point always comes with
            // a list.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		#endregion

        #region Methods.
		#region Associate
		/// <summary>
		/// Add New Event Handler for Associate event.
		/// </summary>
		public void add_Associate( RDO.rdoResultsetEvents_AssociateEventHandler  handler )
		{
            // Every add and remove locks this provider, so the lazy Init, the Advise and the list
            // update happen as one step for threads that share this provider.
            lock (this)
            {
                // Only the first add after construction, or after the last remove, looks up the
                // connection point.
                if (m_ConnectionPoint == null)
                    Init();
                // A new sink per handler: adding the same handler twice advises two sinks, so it
                // runs twice per event.
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                // Advise returns the cookie that identifies this sink on the connection point; it
                // is kept on the sink so that remove can pass it to Unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AssociateDelegate = handler;
                // The sink is listed only after Advise returns, so an Advise that throws leaves
                // the list unchanged.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for Associate event.
		/// </summary>
        public void remove_Associate(RDO.rdoResultsetEvents_AssociateEventHandler handler)
		{
            lock (this)
            {
                // Null means nothing was added yet or the last handler was already removed, so
                // there is nothing to unadvise.
                if (m_aEventSinkHelpers == null)
                    return;

                // Read before removal, so count == 1 further down means the list is now empty.
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    do
                    {
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the first sink whose Associate delegate equals handler is removed;
                        // sinks for other events have this field null and are skipped.
                        if (helper.m_AssociateDelegate != null && helper.m_AssociateDelegate.Equals(handler))
                        {
                            // RemoveAt shifts later items down, which does not matter here because
                            // the loop breaks right after.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: with three sinks for different events, removing one sees
                            // count 3 and keeps the connection point; removing the last one sees
                            // count 1 and releases everything.
                            if (count == 1)
                            {
                                // Releases the runtime's reference to the connection point before
                                // the field is dropped.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        // Without a match the loop ends when index reaches count, and nothing
                        // changes.
                        index++;

                    } while (index < count);
                }
            }
		}
		#endregion
		#region ResultsChanged
		/// <summary>
		/// Add New Event Handler for ResultsChanged event.
		/// </summary>
        public void add_ResultsChanged(RDO.rdoResultsetEvents_ResultsChangedEventHandler handler)
		{
            lock (this)
            {
                // Adding any of the eight events can be the call that runs Init, because all of
                // them share one connection point and one list.
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                // Each sink gets its own cookie, so unadvising one sink leaves the others
                // connected.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ResultsChangedDelegate = handler;
                // The list is what remove searches, so a sink missing from it could not be
                // unadvised later.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for ResultsChanged event.
		/// </summary>
        public void remove_ResultsChanged(RDO.rdoResultsetEvents_ResultsChangedEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches on the ResultsChanged delegate only; the same handler added for
                        // another event is not found here.
                        if (helper.m_ResultsChangedDelegate != null && helper.m_ResultsChangedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Nulling the list makes any later remove return at once until an
                                // add calls Init again.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;

                    } while (index < count);
                }
            }
		}
		#endregion
		#region Dissociate
		/// <summary>
		/// Add New Event Handler for Dissociate event.
		/// </summary>
        public void add_Dissociate(RDO.rdoResultsetEvents_DissociateEventHandler handler)
		{
            lock (this)
            {
                // Lazy lookup as in add_Associate; the state is shared by all eight events.
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // Only this delegate field is set; the other seven stay null from the sink's
                // constructor.
                sinkHelper.m_DissociateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for Dissociate event.
		/// </summary>
        public void remove_Dissociate(RDO.rdoResultsetEvents_DissociateEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches only sinks created by add_Dissociate; other sinks hold null
                        // here.
                        if (helper.m_DissociateDelegate != null && helper.m_DissociateDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // Released only when no sink of any event remains, since count
                                // covers every event.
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
		#endregion
		#region RowStatusChanged
		/// <summary>
		/// Add New Event Handler for RowStatusChanged event.
		/// </summary>
        public void add_RowStatusChanged(RDO.rdoResultsetEvents_RowStatusChangedEventHandler handler)
		{
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The new sink forwards RowStatusChanged and ignores the other seven events.
                sinkHelper.m_RowStatusChangedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for RowStatusChanged event.
		/// </summary>
        public void remove_RowStatusChanged(RDO.rdoResultsetEvents_RowStatusChangedEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Equal delegates match, so a newly made delegate for the same method and
                        // target removes the earlier subscription.
                        if (helper.m_RowStatusChangedDelegate != null && helper.m_RowStatusChangedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // Example: one RowStatusChanged handler added and removed leaves
                                // count 1, so the connection point is released and the next add
                                // calls Init again.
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
		#endregion
		#region RowCurrencyChange
		/// <summary>
		/// Add New Event Handler for RowCurrencyChange event.
		/// </summary>
        public void add_RowCurrencyChange(RDO.rdoResultsetEvents_RowCurrencyChangeEventHandler handler)
		{
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The sink keeps only the RowCurrencyChange delegate; its other event methods do
                // nothing.
                sinkHelper.m_RowCurrencyChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for RowCurrencyChange event.
		/// </summary>
        public void remove_RowCurrencyChange(RDO.rdoResultsetEvents_RowCurrencyChangeEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the first matching sink goes; a handler added twice needs two
                        // removes.
                        if (helper.m_RowCurrencyChangeDelegate != null && helper.m_RowCurrencyChangeDelegate.Equals(handler))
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
		#endregion
		#region WillAssociate
		/// <summary>
		/// Add New Event Handler for WillAssociate event.
		/// </summary>
        public void add_WillAssociate(RDO.rdoResultsetEvents_WillAssociateEventHandler handler)
		{
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // The WillAssociate delegate receives the connection and the by-ref cancel flag
                // from the sink unchanged.
                sinkHelper.m_WillAssociateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for WillAssociate event.
		/// </summary>
        public void remove_WillAssociate(RDO.rdoResultsetEvents_WillAssociateEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches on the WillAssociate delegate only; sinks for other events are
                        // skipped.
                        if (helper.m_WillAssociateDelegate != null && helper.m_WillAssociateDelegate.Equals(handler))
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
		#endregion
		#region WillDissociate
		/// <summary>
		/// Add New Event Handler for WillDissociate event.
		/// </summary>
        public void add_WillDissociate(RDO.rdoResultsetEvents_WillDissociateEventHandler handler)
		{
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // This sink passes the by-ref cancel flag through to the handler.
                sinkHelper.m_WillDissociateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for WillDissociate event.
		/// </summary>
        public void remove_WillDissociate(RDO.rdoResultsetEvents_WillDissociateEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the first sink whose WillDissociate delegate equals handler is
                        // unadvised.
                        if (helper.m_WillDissociateDelegate != null && helper.m_WillDissociateDelegate.Equals(handler))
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
		#endregion
		#region WillUpdateRows
		/// <summary>
		/// Add New Event Handler for WillUpdateRows event.
		/// </summary>
        public void add_WillUpdateRows(RDO.rdoResultsetEvents_WillUpdateRowsEventHandler handler)
		{
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    Init();
                rdoResultsetEvents_SinkHelper sinkHelper = new rdoResultsetEvents_SinkHelper();
            
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                // This sink passes the by-ref 16-bit reason through to the handler.
                sinkHelper.m_WillUpdateRowsDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
		}
		/// <summary>
		/// Remove New Event Handler for WillUpdateRows event.
		/// </summary>
        public void remove_WillUpdateRows(RDO.rdoResultsetEvents_WillUpdateRowsEventHandler handler)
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
                        rdoResultsetEvents_SinkHelper helper = (rdoResultsetEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches on the WillUpdateRows delegate only; other sinks keep their
                        // connections.
                        if (helper.m_WillUpdateRowsDelegate != null && helper.m_WillUpdateRowsDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                // Reached only when this sink was the last one listed for any
                                // event.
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
		#endregion
		/// <summary>
		/// Constructor for Event provider for rdoResultsetEvents (usage: 
		/// for handling rdoResultsetEvents events using delegates).
		/// </summary>
		/// <param name="container">Container object.</param>
        public  rdoResultsetEvents_EventProvider( Object container )
		{
			// The cast throws InvalidCastException if the container lacks
			// IConnectionPointContainer; no connection point is looked up until the first add.
			m_ConnectionPointContainer=(IConnectionPointContainer)container;
		}
		#endregion
        #region IDisposable Members

        public void Dispose()
        {
            // Calls this object's Finalize directly.
            Finalize();
            // Tells the garbage collector not to finalize this object again, since Finalize has
            // already run.
            System.GC.SuppressFinalize(this);
        }
        #endregion
    }
}
