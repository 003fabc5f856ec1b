// Stand-in for the messenger program's side of its private and session events (part 005): the
// program is not part of this repository. It is a connection-point container: its points advise
// and unadvise sinks, and whoever raises an event reaches the advised sinks through Sinks<T>().
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace MessengerProgram
{
    public class MessengerObject : IConnectionPointContainer
    {
        private readonly Dictionary<Guid, ConnectionPoint> points = new Dictionary<Guid, ConnectionPoint>();

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            ConnectionPoint point;
            if (!points.TryGetValue(riid, out point))
            {
                point = new ConnectionPoint(this, riid);
                points.Add(riid, point);
            }
            ppCP = point;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The sinks advised at the connection point of event interface T.
        /// </summary>
        public IEnumerable<T> Sinks<T>()
        {
            ConnectionPoint point;
            return points.TryGetValue(typeof(T).GUID, out point) ? point.Sinks.Values.Cast<T>().ToList() : new List<T>();
        }

        private class ConnectionPoint : IConnectionPoint
        {
            // The error a connection point gives for a cookie it did not hand out.
            private const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
            private readonly MessengerObject container;
            private readonly Guid eventInterface;
            private int lastCookie;

            internal ConnectionPoint(MessengerObject container, Guid eventInterface)
            {
                this.container = container;
                this.eventInterface = eventInterface;
                Sinks = new Dictionary<int, object>();
            }

            internal Dictionary<int, object> Sinks { get; private set; }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                pdwCookie = ++lastCookie;
                Sinks.Add(pdwCookie, pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!Sinks.Remove(dwCookie))
                    throw new COMException("No connection has this cookie.", CONNECT_E_NOCONNECTION);
            }

            public void GetConnectionInterface(out Guid pIID)
            {
                pIID = eventInterface;
            }

            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
            {
                ppCPC = container;
            }

            public void EnumConnections(out IEnumConnections ppEnum)
            {
                throw new NotImplementedException();
            }
        }
    }
}
