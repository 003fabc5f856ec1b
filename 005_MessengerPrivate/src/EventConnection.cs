namespace MessengerPrivate
{
    using System;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Connects one sink to the messenger object's connection point for one event interface, and
    /// disconnects it again. The cookie of the connection is kept in the sink's m_dwCookie.
    /// </summary>
    internal sealed class EventConnection<TSink> where TSink : class
    {
        private static readonly FieldInfo cookie = typeof(TSink).GetField("m_dwCookie");
        private readonly IConnectionPointContainer messenger;
        private readonly Func<TSink> create;
        private Guid eventInterface;
        private IConnectionPoint point;

        internal EventConnection(IConnectionPointContainer messenger, Guid eventInterface, Func<TSink> create)
        {
            this.messenger = messenger;
            this.eventInterface = eventInterface;
            this.create = create;
        }

        /// <summary>
        /// The connected sink, or null while no handler is added.
        /// </summary>
        internal TSink Sink { get; private set; }

        /// <summary>
        /// Makes and advises the sink if there is none yet, and returns it.
        /// </summary>
        internal TSink Connect()
        {
            if (this.Sink == null)
            {
                int dwCookie;
                TSink sink = this.create();
                this.messenger.FindConnectionPoint(ref this.eventInterface, out this.point);
                this.point.Advise(sink, out dwCookie);
                cookie.SetValue(sink, dwCookie);
                this.Sink = sink;
            }
            return this.Sink;
        }

        internal void Disconnect()
        {
            if (this.Sink != null)
            {
                this.point.Unadvise((int)cookie.GetValue(this.Sink));
                this.point = null;
                this.Sink = null;
            }
        }

        /// <summary>
        /// Disconnects once no delegate field of the sink holds a handler.
        /// </summary>
        internal void DisconnectIfUnused()
        {
            if (this.Sink != null && !typeof(TSink).GetFields().Any(
                f => typeof(Delegate).IsAssignableFrom(f.FieldType) && f.GetValue(this.Sink) != null))
                this.Disconnect();
        }
    }
}
