/*
 * Checks each event provider end to end against a managed IConnectionPointContainer. Container
 * keeps one Point per interface ID; Point stores advised sinks under increasing cookies, and Raise
 * invokes a call on every current sink, playing the event source. Every test registers the point
 * with For, builds the provider on the container and subscribes two handlers through the *_Event
 * interface. It then raises, removes the first handler and raises again, so the log shows both
 * handlers once and then only the second. The environment test also disposes the provider and
 * checks that the point has no sinks left.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using RDO;
using Xunit;

namespace RDO.Tests
{
    /// <summary>A managed connection point container (there is no COM here): one point per interface ID.</summary>
    class Container : IConnectionPointContainer
    {
        public readonly Dictionary<Guid, Point> Points = new Dictionary<Guid, Point>();

        /// <summary>
        /// Finds or creates the point for a source interface keyed by Type.GUID, which reads the
        /// interface's Guid attribute. Repeat calls return the same Point, so the test and the
        /// provider share it.
        /// </summary>
        public Point For(Type sink)
        {
            Point p;
            if (!Points.TryGetValue(sink.GUID, out p)) Points[sink.GUID] = p = new Point();
            return p;
        }

        /// <summary>
        /// The provider's lookup path. An ID never registered through For throws ArgumentException
        /// rather than handing back null, so a test that skips For fails at the lookup.
        /// </summary>
        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            Point p;
            if (!Points.TryGetValue(riid, out p)) throw new ArgumentException("no connection point " + riid);
            ppCP = p;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotSupportedException(); }
    }

    class Point : IConnectionPoint
    {
        public readonly Dictionary<int, object> Sinks = new Dictionary<int, object>();
        /// <summary>
        /// Cookies start at 1 and only grow, so a cookie is never reused, even after Unadvise.
        /// </summary>
        int next = 1;

        public void Advise(object pUnkSink, out int pdwCookie) { pdwCookie = next++; Sinks[pdwCookie] = pUnkSink; }
        public void Unadvise(int dwCookie) { Sinks.Remove(dwCookie); }
        public void GetConnectionInterface(out Guid pIID) { throw new NotSupportedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotSupportedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotSupportedException(); }

        /// <summary>
        /// Copies the sinks into a list first, because a sink unadvised during the loop would
        /// otherwise change the dictionary mid-enumeration and throw. Each sink is cast to T, so
        /// one that does not implement the source interface throws InvalidCastException.
        /// </summary>
        public void Raise<T>(Action<T> call) { foreach (var s in new List<object>(Sinks.Values)) call((T)s); }
    }

    public class EventProviderTests
    {
        [Fact]
        public void EnvironmentBeginTransReachesEachHandlerUntilRemovedAndDisposeUnadvises()
        {
            var c = new Container();
            var point = c.For(typeof(rdoEnvironmentEvents));
            var calls = new List<string>();
            rdoEnvironmentEvents_BeginTransEventHandler a = () => calls.Add("a"), b = () => calls.Add("b");
            var provider = new rdoEnvironmentEvents_EventProvider(c);
            rdoEnvironmentEvents_Event events = provider;
            events.BeginTrans += a;
            events.BeginTrans += b;
            // CommitTrans is raised with no CommitTrans handler attached, so it must add nothing;
            // the log gets a, then b, from BeginTrans only.
            point.Raise<rdoEnvironmentEvents>(s => { s.BeginTrans(); s.CommitTrans(); });
            events.BeginTrans -= a;
            point.Raise<rdoEnvironmentEvents>(s => s.BeginTrans());
            // Trace: the first raise logs a and b; removing a leaves b, and the second raise logs
            // b, giving a, b, b.
            Assert.Equal(new[] { "a", "b", "b" }, calls);
            provider.Dispose();
            // Dispose has to have unadvised the helper's cookie, leaving the dictionary empty.
            Assert.Empty(point.Sinks);
        }

        [Fact]
        public void EngineInfoMessageReachesEachHandlerUntilRemoved()
        {
            var c = new Container();
            var point = c.For(typeof(rdoEngineEvents));
            var calls = new List<string>();
            rdoEngineEvents_InfoMessageEventHandler a = () => calls.Add("a"), b = () => calls.Add("b");
            rdoEngineEvents_Event events = new rdoEngineEvents_EventProvider(c);
            events.InfoMessage += a;
            events.InfoMessage += b;
            point.Raise<rdoEngineEvents>(s => s.InfoMessage());
            events.InfoMessage -= a;
            point.Raise<rdoEngineEvents>(s => s.InfoMessage());
            Assert.Equal(new[] { "a", "b", "b" }, calls);
        }

        [Fact]
        public void ConnectionWillExecuteCanCancelUntilRemoved()
        {
            var c = new Container();
            var point = c.For(typeof(rdoConnectionEvents));
            var calls = new List<string>();
            // a writes true through the by-ref Cancel and b leaves it alone, so the flag after a
            // raise shows whether a still ran.
            rdoConnectionEvents_WillExecuteEventHandler a = (rdoQuery q, ref bool cancel) => { calls.Add("a"); cancel = true; };
            rdoConnectionEvents_WillExecuteEventHandler b = (rdoQuery q, ref bool cancel) => calls.Add("b");
            rdoConnectionEvents_Event events = new rdoConnectionEvents_EventProvider(c);
            events.WillExecute += a;
            events.WillExecute += b;
            bool cancelled = false;
            point.Raise<rdoConnectionEvents>(s => s.WillExecute(null, ref cancelled));
            Assert.True(cancelled);
            events.WillExecute -= a;
            // Reset before the second raise; with only b attached, nothing sets the flag, so it
            // stays false.
            cancelled = false;
            point.Raise<rdoConnectionEvents>(s => s.WillExecute(null, ref cancelled));
            Assert.False(cancelled);
            Assert.Equal(new[] { "a", "b", "b" }, calls);
        }

        [Fact]
        public void ColumnWillChangeDataSeesTheValueUntilRemoved()
        {
            var c = new Container();
            var point = c.For(typeof(rdoColumnEvents));
            var seen = new List<object>();
            rdoColumnEvents_WillChangeDataEventHandler a = (ref object v, ref bool cancel) => seen.Add("a:" + v);
            rdoColumnEvents_WillChangeDataEventHandler b = (ref object v, ref bool cancel) => seen.Add("b:" + v);
            rdoColumnEvents_Event events = new rdoColumnEvents_EventProvider(c);
            events.WillChangeData += a;
            events.WillChangeData += b;
            // value is captured by the lambda, so setting it to 6 below changes what the second
            // raise passes; the handlers log a:5 and b:5, then b:6.
            object value = 5; bool no = false;
            point.Raise<rdoColumnEvents>(s => s.WillChangeData(ref value, ref no));
            events.WillChangeData -= a;
            value = 6;
            point.Raise<rdoColumnEvents>(s => s.WillChangeData(ref value, ref no));
            Assert.Equal(new object[] { "a:5", "b:5", "b:6" }, seen);
        }

        [Fact]
        public void ResultsetWillUpdateRowsSeesTheReasonUntilRemoved()
        {
            var c = new Container();
            var point = c.For(typeof(rdoResultsetEvents));
            var seen = new List<string>();
            rdoResultsetEvents_WillUpdateRowsEventHandler a = (ref short r) => seen.Add("a" + r);
            rdoResultsetEvents_WillUpdateRowsEventHandler b = (ref short r) => seen.Add("b" + r);
            rdoResultsetEvents_Event events = new rdoResultsetEvents_EventProvider(c);
            events.WillUpdateRows += a;
            events.WillUpdateRows += b;
            short reason = 2;
            // Associate is raised with no handler attached and must leave seen untouched; reason 2
            // gives a2 and b2, then only b2 once a is removed.
            point.Raise<rdoResultsetEvents>(s => { s.WillUpdateRows(ref reason); s.Associate(); });
            events.WillUpdateRows -= a;
            point.Raise<rdoResultsetEvents>(s => s.WillUpdateRows(ref reason));
            Assert.Equal(new[] { "a2", "b2", "b2" }, seen);
        }
    }
}
