/*
 * Passes events from RDO objects to .NET delegates: transaction events on an environment, info
 * messages from the engine, connection and query events on a connection, and data events on a
 * column. Each sink helper implements an event interface and, when the event source calls one of
 * its methods, invokes the matching delegate if one is set. Each event provider wraps an object
 * that must implement IConnectionPointContainer. The first add_ call looks up the connection
 * point, and every add_ call advises a new sink and keeps it in a list with its cookie. A remove_
 * call unadvises the first sink whose delegate equals the handler, and removing the last sink
 * releases the connection point so the next add_ looks it up again.
 */
namespace RDO {
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Sink object handed to the connection point for environment transaction events.
    /// ClassInterfaceType.None exposes only the implemented event interface to COM, and FHidden
    /// keeps the type out of type-library browsing.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class rdoEnvironmentEvents_SinkHelper : rdoEnvironmentEvents
    {
        /// <summary>
        /// A provider sets only one of these three fields on a given sink, so a sink created for
        /// BeginTrans ignores CommitTrans and RollbackTrans calls.
        /// </summary>
        public rdoEnvironmentEvents_BeginTransEventHandler m_BeginTransDelegate;
        public rdoEnvironmentEvents_CommitTransEventHandler m_CommitTransDelegate;
        public rdoEnvironmentEvents_RollbackTransEventHandler m_RollbackTransDelegate;
        /// <summary>
        /// Cookie returned by Advise for this sink; the provider passes it back to Unadvise to
        /// disconnect this one sink and no other.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Called by the event source. The null check matters because the provider advises the sink
        /// before it assigns the delegate, so an event that arrives in that gap is dropped instead
        /// of throwing NullReferenceException.
        /// </summary>
        public void BeginTrans()
        {
            if (this.m_BeginTransDelegate != null)
            {
                this.m_BeginTransDelegate();
            }
        }

        public void CommitTrans()
        {
            if (this.m_CommitTransDelegate != null)
            {
                this.m_CommitTransDelegate();
            }
        }

        public void RollbackTrans()
        {
            if (this.m_RollbackTransDelegate != null)
            {
                this.m_RollbackTransDelegate();
            }
        }

        /// <summary>
        /// Internal so that only the providers in this assembly create sinks. The cookie stays 0
        /// until Advise returns the real value.
        /// </summary>
        internal rdoEnvironmentEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_BeginTransDelegate = null;
            this.m_CommitTransDelegate = null;
            this.m_RollbackTransDelegate = null;
        }
    }

    internal sealed partial class rdoEnvironmentEvents_EventProvider : rdoEnvironmentEvents_Event, IDisposable
    {
        /// <summary>
        /// Null until the first add_ call, and null again after the last sink is removed; add_
        /// methods test this field to decide whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Set once by the constructor and reused by every Init, so the connection point can be
        /// looked up again after a full release.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Every sink this provider has advised and not yet removed, in the order the sinks were
        /// added; remove_ methods search it from the front.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Looks up the environment event connection point and starts an empty sink list. Callers
        /// hold the lock and call this only when m_ConnectionPoint is null, so the lookup and the
        /// new list are never raced.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            // Identifier of the outgoing event interface to look up; it must name an interface the
            // container offers, or FindConnectionPoint fails and the add_ call fails with it.
            Guid guid = new Guid(new byte[] { 0xbc, 0xdf, 0x39, 0x8b, 0x47, 0x36, 0xcf, 0x11, 0x81, 0x4a, 0, 170, 0, 0xa4, 12, 0x25 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
            this.m_ConnectionPoint = (IConnectionPoint) point;
            // Replaces any earlier list, which is safe only because Init runs after the last sink
            // was removed and the list was set to null.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Registers a BeginTrans handler by advising a fresh sink that carries only this handler.
        /// Adding the same handler twice creates two sinks, so the event reaches it twice until it
        /// is removed twice.
        /// </summary>
        public void add_BeginTrans(rdoEnvironmentEvents_BeginTransEventHandler handler)
        {
            // Locking the provider keeps concurrent add_ and remove_ calls from interleaving their
            // changes to the connection point and the sink list.
            lock (this)
            {
                // Lazy lookup: the connection point is found on first use, so a provider with no
                // handlers holds no connection point.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoEnvironmentEvents_SinkHelper helper = new rdoEnvironmentEvents_SinkHelper();
                int pdwCookie = 0;
                // Advise hands the sink to the event source and returns a cookie; from here on the
                // source can call the sink, possibly before its delegate is set below.
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                // Combining with the sink's null field yields the handler itself, so the field
                // holds exactly the handler and the Equals test in remove_BeginTrans can match it.
                helper.m_BeginTransDelegate = (rdoEnvironmentEvents_BeginTransEventHandler) Delegate.Combine(helper.m_BeginTransDelegate, handler);
                // The sink is listed only after Advise succeeds; if Advise throws, no
                // half-registered entry is left in the list.
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same steps as add_BeginTrans, with the handler stored in the sink's CommitTrans field.
        /// </summary>
        public void add_CommitTrans(rdoEnvironmentEvents_CommitTransEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoEnvironmentEvents_SinkHelper helper = new rdoEnvironmentEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_CommitTransDelegate = (rdoEnvironmentEvents_CommitTransEventHandler) Delegate.Combine(helper.m_CommitTransDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same steps as add_BeginTrans, with the handler stored in the sink's RollbackTrans field.
        /// </summary>
        public void add_RollbackTrans(rdoEnvironmentEvents_RollbackTransEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoEnvironmentEvents_SinkHelper helper = new rdoEnvironmentEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_RollbackTransDelegate = (rdoEnvironmentEvents_RollbackTransEventHandler) Delegate.Combine(helper.m_RollbackTransDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// The cast throws InvalidCastException when the container does not implement
        /// IConnectionPointContainer; no connection point is looked up until a handler is added.
        /// </summary>
        public rdoEnvironmentEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Runs the class's Finalize directly, then GC.SuppressFinalize tells the runtime not to
        /// run it a second time during collection.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Unregisters one BeginTrans handler, searching sinks from the oldest. A handler that was
        /// never added, or a call made when no sinks exist, changes nothing.
        /// </summary>
        public void remove_BeginTrans(rdoEnvironmentEvents_BeginTransEventHandler handler)
        {
            lock (this)
            {
                int count;
                // A null list means Init has not run yet, or the last sink was removed and the
                // connection point released.
                if (this.m_aEventSinkHelpers != null)
                {
                    // Count is read before RemoveAt so that the test below can see whether the
                    // list held a single sink. Example: with 1 sink, count is 1, the list becomes
                    // empty and the connection point is released; with 3 sinks, count is 3 and the
                    // connection point is kept.
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoEnvironmentEvents_SinkHelper helper = (rdoEnvironmentEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        // Only sinks created by add_BeginTrans have this field set, so sinks for
                        // the other two events are skipped even when they carry the same delegate.
                        if ((helper.m_BeginTransDelegate != null) && helper.m_BeginTransDelegate.Equals(handler))
                        {
                            // The sink leaves the list before Unadvise, using the cookie saved
                            // when it was advised.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // True only when the removed sink was the last one; releasing the
                            // connection point and clearing both fields returns the provider to
                            // its state before the first add_.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stopping here is required: RemoveAt shifted the later items down
                            // while the loop bound still uses the old count, so one more pass
                            // could index past the end. It also limits each call to removing one
                            // registration.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same search and release steps as remove_BeginTrans, matching on the sink's CommitTrans
        /// field.
        /// </summary>
        public void remove_CommitTrans(rdoEnvironmentEvents_CommitTransEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoEnvironmentEvents_SinkHelper helper = (rdoEnvironmentEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_CommitTransDelegate != null) && helper.m_CommitTransDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }

        /// <summary>
        /// Same search and release steps as remove_BeginTrans, matching on the sink's RollbackTrans
        /// field.
        /// </summary>
        public void remove_RollbackTrans(rdoEnvironmentEvents_RollbackTransEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoEnvironmentEvents_SinkHelper helper = (rdoEnvironmentEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_RollbackTransDelegate != null) && helper.m_RollbackTransDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }
    }

    /// <summary>
    /// Sink for engine events, carrying one delegate for the InfoMessage event.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class rdoEngineEvents_SinkHelper : rdoEngineEvents
    {
        public rdoEngineEvents_InfoMessageEventHandler m_InfoMessageDelegate;
        /// <summary>
        /// Cookie from Advise, used later by remove_InfoMessage to unadvise this sink.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// The null check drops an InfoMessage that arrives between Advise and the assignment of
        /// the delegate.
        /// </summary>
        public void InfoMessage()
        {
            if (this.m_InfoMessageDelegate != null)
            {
                this.m_InfoMessageDelegate();
            }
        }

        internal rdoEngineEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_InfoMessageDelegate = null;
        }
    }

    internal sealed partial class rdoEngineEvents_EventProvider : rdoEngineEvents_Event, IDisposable
    {
        private IConnectionPoint m_ConnectionPoint;
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Same lazy setup as the environment provider, but for the engine event interface; callers
        /// run it under the lock when no connection point is held.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            // Interface identifier of the engine's outgoing event interface; it must match an
            // interface the container offers for the lookup to succeed.
            Guid guid = new Guid(new byte[] { 0x43, 0x86, 0, 0xee, 0xa8, 100, 0xce, 0x11, 0x92, 15, 8, 0, 0x2b, 0x36, 0x9a, 0x33 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
            this.m_ConnectionPoint = (IConnectionPoint) point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Advises a new sink carrying only this handler and records it with its cookie; a handler
        /// added twice is called twice per event.
        /// </summary>
        public void add_InfoMessage(rdoEngineEvents_InfoMessageEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoEngineEvents_SinkHelper helper = new rdoEngineEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_InfoMessageDelegate = (rdoEngineEvents_InfoMessageEventHandler) Delegate.Combine(helper.m_InfoMessageDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Stores the container as IConnectionPointContainer, throwing InvalidCastException if the
        /// object does not implement it.
        /// </summary>
        public rdoEngineEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Runs Finalize directly and then suppresses the runtime's finalization of this provider.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Removes the oldest sink whose delegate equals the handler. The count is read before
        /// removal, so count 1 means the list is now empty and the connection point is released;
        /// the break keeps the loop from reading past the shortened list.
        /// </summary>
        public void remove_InfoMessage(rdoEngineEvents_InfoMessageEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoEngineEvents_SinkHelper helper = (rdoEngineEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_InfoMessageDelegate != null) && helper.m_InfoMessageDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }
    }

    /// <summary>
    /// Sink for connection events, holding up to six delegates, of which a provider sets one per
    /// sink.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class rdoConnectionEvents_SinkHelper : rdoConnectionEvents
    {
        public rdoConnectionEvents_ConnectEventHandler m_ConnectDelegate;
        public rdoConnectionEvents_BeforeConnectEventHandler m_BeforeConnectDelegate;
        public rdoConnectionEvents_DisconnectEventHandler m_DisconnectDelegate;
        public rdoConnectionEvents_QueryCompleteEventHandler m_QueryCompleteDelegate;
        public rdoConnectionEvents_QueryTimeoutEventHandler m_QueryTimeoutDelegate;
        public rdoConnectionEvents_WillExecuteEventHandler m_WillExecuteDelegate;
        /// <summary>
        /// Cookie from Advise, used to unadvise this sink when its handler is removed.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Both arguments are passed by reference, so a handler can change the connect string or
        /// options, and the event source sees the changed values after this call returns.
        /// </summary>
        public void BeforeConnect(ref string ConnectString, ref object Options)
        {
            if (this.m_BeforeConnectDelegate != null)
            {
                this.m_BeforeConnectDelegate(ref ConnectString, ref Options);
            }
        }

        public void Connect(bool connected)
        {
            if (this.m_ConnectDelegate != null)
            {
                this.m_ConnectDelegate(connected);
            }
        }

        public void Disconnect()
        {
            if (this.m_DisconnectDelegate != null)
            {
                this.m_DisconnectDelegate();
            }
        }

        /// <summary>
        /// Passes the query and the completion flag through to the handler unchanged.
        /// </summary>
        public void QueryComplete(rdoQuery Query, bool sucess)
        {
            if (this.m_QueryCompleteDelegate != null)
            {
                this.m_QueryCompleteDelegate(Query, sucess);
            }
        }

        /// <summary>
        /// A handler can set Cancel through the reference parameter, and the changed value goes
        /// back to the event source.
        /// </summary>
        public void QueryTimeout(rdoQuery Query, ref bool Cancel)
        {
            if (this.m_QueryTimeoutDelegate != null)
            {
                this.m_QueryTimeoutDelegate(Query, ref Cancel);
            }
        }

        /// <summary>
        /// Cancel is passed by reference, so a handler can change it and the event source sees the
        /// result after this call.
        /// </summary>
        public void WillExecute(rdoQuery Query, ref bool Cancel)
        {
            if (this.m_WillExecuteDelegate != null)
            {
                this.m_WillExecuteDelegate(Query, ref Cancel);
            }
        }

        /// <summary>
        /// Starts with no delegates and cookie 0; the provider fills in the cookie and one delegate
        /// after Advise.
        /// </summary>
        internal rdoConnectionEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ConnectDelegate = null;
            this.m_BeforeConnectDelegate = null;
            this.m_DisconnectDelegate = null;
            this.m_QueryCompleteDelegate = null;
            this.m_QueryTimeoutDelegate = null;
            this.m_WillExecuteDelegate = null;
        }
    }

    internal sealed partial class rdoConnectionEvents_EventProvider : rdoConnectionEvents_Event, IDisposable
    {
        /// <summary>
        /// Null until the first add_ call and after the last sink is removed; add_ methods call
        /// Init when it is null.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Kept from the constructor so the connection point can be looked up again after release.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sinks for all six connection events share this one list, and each remove_ method matches
        /// only on its own delegate field.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Looks up the connection event connection point and starts an empty sink list; it runs
        /// under the lock when no connection point is held.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            // Identifier of the connection's outgoing event interface; if the container does not
            // offer it, FindConnectionPoint fails and the add_ call fails too.
            Guid guid = new Guid(new byte[] { 0xbd, 0xdf, 0x39, 0x8b, 0x47, 0x36, 0xcf, 0x11, 0x81, 0x4a, 0, 170, 0, 0xa4, 12, 0x25 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out point);
            this.m_ConnectionPoint = (IConnectionPoint) point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Advises a new sink carrying only the BeforeConnect handler. The sink is listed after
        /// Advise, so a failing Advise leaves the list unchanged.
        /// </summary>
        public void add_BeforeConnect(rdoConnectionEvents_BeforeConnectEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_BeforeConnectDelegate = (rdoConnectionEvents_BeforeConnectEventHandler) Delegate.Combine(helper.m_BeforeConnectDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same pattern as add_BeforeConnect, storing the handler in the sink's Connect field.
        /// </summary>
        public void add_Connect(rdoConnectionEvents_ConnectEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_ConnectDelegate = (rdoConnectionEvents_ConnectEventHandler) Delegate.Combine(helper.m_ConnectDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same pattern as add_BeforeConnect, storing the handler in the sink's Disconnect field.
        /// </summary>
        public void add_Disconnect(rdoConnectionEvents_DisconnectEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_DisconnectDelegate = (rdoConnectionEvents_DisconnectEventHandler) Delegate.Combine(helper.m_DisconnectDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same pattern as add_BeforeConnect, storing the handler in the sink's QueryComplete
        /// field.
        /// </summary>
        public void add_QueryComplete(rdoConnectionEvents_QueryCompleteEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_QueryCompleteDelegate = (rdoConnectionEvents_QueryCompleteEventHandler) Delegate.Combine(helper.m_QueryCompleteDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same pattern as add_BeforeConnect, storing the handler in the sink's QueryTimeout field.
        /// </summary>
        public void add_QueryTimeout(rdoConnectionEvents_QueryTimeoutEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_QueryTimeoutDelegate = (rdoConnectionEvents_QueryTimeoutEventHandler) Delegate.Combine(helper.m_QueryTimeoutDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Same pattern as add_BeforeConnect, storing the handler in the sink's WillExecute field.
        /// </summary>
        public void add_WillExecute(rdoConnectionEvents_WillExecuteEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                rdoConnectionEvents_SinkHelper helper = new rdoConnectionEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_WillExecuteDelegate = (rdoConnectionEvents_WillExecuteEventHandler) Delegate.Combine(helper.m_WillExecuteDelegate, handler);
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Casts the container and stores it; the cast throws InvalidCastException if the object
        /// lacks IConnectionPointContainer.
        /// </summary>
        public rdoConnectionEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Runs Finalize directly, then suppresses the runtime's own finalization of this provider.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Removes the oldest sink whose BeforeConnect delegate equals the handler. The count taken
        /// before removal decides release: with count 1 the list empties, so the connection point
        /// is released even though other events may have been added earlier and already removed.
        /// </summary>
        public void remove_BeforeConnect(rdoConnectionEvents_BeforeConnectEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_BeforeConnectDelegate != null) && helper.m_BeforeConnectDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Count covers sinks for all six events, so the connection point stays
                            // while any sink remains, whichever event it serves.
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
        }

        /// <summary>
        /// Same search as remove_BeforeConnect, matching on the Connect field; the break prevents
        /// indexing past the list after RemoveAt.
        /// </summary>
        public void remove_Connect(rdoConnectionEvents_ConnectEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_ConnectDelegate != null) && helper.m_ConnectDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }

        /// <summary>
        /// Same search as remove_BeforeConnect, matching on the Disconnect field.
        /// </summary>
        public void remove_Disconnect(rdoConnectionEvents_DisconnectEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_DisconnectDelegate != null) && helper.m_DisconnectDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }

        /// <summary>
        /// Same search as remove_BeforeConnect, matching on the QueryComplete field.
        /// </summary>
        public void remove_QueryComplete(rdoConnectionEvents_QueryCompleteEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_QueryCompleteDelegate != null) && helper.m_QueryCompleteDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }

        /// <summary>
        /// Same search as remove_BeforeConnect, matching on the QueryTimeout field.
        /// </summary>
        public void remove_QueryTimeout(rdoConnectionEvents_QueryTimeoutEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_QueryTimeoutDelegate != null) && helper.m_QueryTimeoutDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }

        /// <summary>
        /// Same search as remove_BeforeConnect, matching on the WillExecute field; it releases the
        /// connection point only when the removed sink was the last of all six kinds.
        /// </summary>
        public void remove_WillExecute(rdoConnectionEvents_WillExecuteEventHandler handler)
        {
            lock (this)
            {
                int count;
                if (this.m_aEventSinkHelpers != null)
                {
                    count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i <= (count - 1); i++)
                    {
                        rdoConnectionEvents_SinkHelper helper = (rdoConnectionEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_WillExecuteDelegate != null) && helper.m_WillExecuteDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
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
        }
    }

    /// <summary>
    /// Sink for column events, with delegates for the change notification and for the event raised
    /// before a change.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class rdoColumnEvents_SinkHelper : rdoColumnEvents
    {
        public rdoColumnEvents_DataChangedEventHandler m_DataChangedDelegate;
        public rdoColumnEvents_WillChangeDataEventHandler m_WillChangeDataDelegate;
        /// <summary>
        /// Cookie identifying this sink's advise connection, used to unadvise it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Calls the DataChanged handler when one is set, and otherwise does nothing.
        /// </summary>
        public void DataChanged()
        {
            if (this.m_DataChangedDelegate != null)
            {
                this.m_DataChangedDelegate();
            }
        }

        /// <summary>
        /// Value and Cancel are by reference, so a handler can change the value to be stored or set
        /// Cancel, and the caller sees both after return.
        /// </summary>
        public void WillChangeData(ref object Value, ref bool Cancel)
        {
            if (this.m_WillChangeDataDelegate != null)
            {
                this.m_WillChangeDataDelegate(ref Value, ref Cancel);
            }
        }

        /// <summary>
        /// Starts with cookie 0 and both delegates null, so either event is ignored until a
        /// delegate is assigned.
        /// </summary>
        internal rdoColumnEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_DataChangedDelegate = null;
            this.m_WillChangeDataDelegate = null;
        }
    }
}
