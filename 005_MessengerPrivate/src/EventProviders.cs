/*
 * Exposes the three event interfaces of the messenger object as .NET events, with one provider
 * class per interface. Each provider owns a single EventConnection, built from the interface's
 * GUID and a factory for its sink helper. Every add accessor calls Connect, which advises a sink
 * only when none exists, and then combines the handler into that sink's matching delegate field.
 * Every remove accessor subtracts the handler and then lets DisconnectIfUnused decide, by
 * reflection over the sink's fields, whether the advise can be dropped.
 */
namespace MessengerPrivate
{
    using System;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Delivers the events of DMessengerPrivateEvents from the messenger object to .NET handlers. The first
    /// handler added connects a sink to the object's connection point; removing the last one, or
    /// Dispose, disconnects it.
    /// </summary>
    public sealed class DMessengerPrivateEvents_EventProvider : IDisposable
    {
        /// <summary>
        /// One connection serves all six events, so their handlers share a single sink and a single
        /// advise cookie.
        /// </summary>
        private readonly EventConnection<DMessengerPrivateEvents_SinkHelper> connection;

        /// <summary>
        /// The container is only stored here. FindConnectionPoint is first called by the first add,
        /// so any failure to find the point surfaces there rather than at construction.
        /// </summary>
        public DMessengerPrivateEvents_EventProvider(IConnectionPointContainer messenger)
        {
            // typeof(...).GUID reads the Guid attribute of DMessengerPrivateEvents, and that GUID
            // selects the connection point. The factory runs only when Connect finds no sink.
            this.connection = new EventConnection<DMessengerPrivateEvents_SinkHelper>(
                messenger, typeof(DMessengerPrivateEvents).GUID, () => new DMessengerPrivateEvents_SinkHelper());
        }

        /// <summary>
        /// Unadvises even while handlers are still attached; those handlers stay in the dropped
        /// sink and are not called again. A second Dispose does nothing because Disconnect checks
        /// for a null sink. An add after Dispose advises a fresh sink.
        /// </summary>
        public void Dispose()
        {
            this.connection.Disconnect();
        }

        public event DMessengerPrivateEvents_OnLockChallengeEventHandler OnLockChallenge
        {
            // Connect runs before the combine, so the first add of any event in this class advises
            // the sink and later adds reuse it. Adding the same handler twice puts it in the
            // invocation list twice, and it then needs two removes.
            add { this.connection.Connect().m_OnLockChallengeDelegate += value; }
            remove
            {
                // Sink is null before any add and after Dispose; the check skips the subtraction
                // in those cases instead of dereferencing null.
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockChallengeDelegate -= value;
                // DisconnectIfUnused scans every public delegate field of the sink, so emptying
                // one event is not enough. For example, with handlers on OnLockResult and
                // OnLockEnable, removing the OnLockResult one keeps the sink advised, and removing
                // the OnLockEnable one then unadvises it.
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMessengerPrivateEvents_OnLockResultEventHandler OnLockResult
        {
            add { this.connection.Connect().m_OnLockResultDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockResultDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMessengerPrivateEvents_OnLockEnableEventHandler OnLockEnable
        {
            add { this.connection.Connect().m_OnLockEnableDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockEnableDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMessengerPrivateEvents_OnLockStatusChangedEventHandler OnLockStatusChanged
        {
            add { this.connection.Connect().m_OnLockStatusChangedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockStatusChangedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Its delegate takes b by ref. With several handlers, the multicast delegate passes the
        /// same variable to each in turn, so each handler sees the value the previous one left.
        /// </summary>
        public event DMessengerPrivateEvents_OnAlertReceivedEventHandler OnAlertReceived
        {
            add { this.connection.Connect().m_OnAlertReceivedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAlertReceivedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// The last event of this provider; b is passed on as an untyped object.
        /// </summary>
        public event DMessengerPrivateEvents_OnContactListAddEventHandler OnContactListAdd
        {
            add { this.connection.Connect().m_OnContactListAddDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnContactListAddDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }
    }

    /// <summary>
    /// Delivers the events of DMsgrSessionManagerEvents from the messenger object to .NET handlers. The first
    /// handler added connects a sink to the object's connection point; removing the last one, or
    /// Dispose, disconnects it.
    /// </summary>
    public sealed class DMsgrSessionManagerEvents_EventProvider : IDisposable
    {
        /// <summary>
        /// Shared by the eight events of this provider, in the same way as the connection of the
        /// private-events provider.
        /// </summary>
        private readonly EventConnection<DMsgrSessionManagerEvents_SinkHelper> connection;

        public DMsgrSessionManagerEvents_EventProvider(IConnectionPointContainer messenger)
        {
            // The GUID of DMsgrSessionManagerEvents selects a different connection point from the
            // private-events provider. A provider of each kind on the same container holds two
            // separate advises.
            this.connection = new EventConnection<DMsgrSessionManagerEvents_SinkHelper>(
                messenger, typeof(DMsgrSessionManagerEvents).GUID, () => new DMsgrSessionManagerEvents_SinkHelper());
        }

        /// <summary>
        /// Like the other providers, drops the advise regardless of remaining handlers, and is
        /// harmless when nothing is connected.
        /// </summary>
        public void Dispose()
        {
            this.connection.Disconnect();
        }

        /// <summary>
        /// c is passed by ref, so a handler can write a value back into the caller's variable. With
        /// several handlers, each sees what the one before it wrote.
        /// </summary>
        public event DMsgrSessionManagerEvents_OnInvitationEventHandler OnInvitation
        {
            add { this.connection.Connect().m_OnInvitationDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnInvitationDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionManagerEvents_OnAppRegisteredEventHandler OnAppRegistered
        {
            add { this.connection.Connect().m_OnAppRegisteredDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAppRegisteredDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionManagerEvents_OnAppUnRegisteredEventHandler OnAppUnRegistered
        {
            add { this.connection.Connect().m_OnAppUnRegisteredDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAppUnRegisteredDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Shares its name with an event of the private-events provider but has its own delegate
        /// type and connection point. Handlers added here receive only what is raised at the
        /// DMsgrSessionManagerEvents point.
        /// </summary>
        public event DMsgrSessionManagerEvents_OnLockChallengeEventHandler OnLockChallenge
        {
            add { this.connection.Connect().m_OnLockChallengeDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockChallengeDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionManagerEvents_OnLockResultEventHandler OnLockResult
        {
            add { this.connection.Connect().m_OnLockResultDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockResultDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionManagerEvents_OnLockEnableEventHandler OnLockEnable
        {
            add { this.connection.Connect().m_OnLockEnableDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockEnableDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionManagerEvents_OnLockStatusChangedEventHandler OnLockStatusChanged
        {
            add { this.connection.Connect().m_OnLockStatusChangedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnLockStatusChangedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Takes no arguments. Removing its handler can still be the step that unadvises the sink,
        /// if all other fields are already empty.
        /// </summary>
        public event DMsgrSessionManagerEvents_OnAppShutdownEventHandler OnAppShutdown
        {
            add { this.connection.Connect().m_OnAppShutdownDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAppShutdownDelegate -= value;
                // Applies the same whole-sink check as every other remove accessor in this class.
                this.connection.DisconnectIfUnused();
            }
        }
    }

    /// <summary>
    /// Delivers the events of DMsgrSessionEvents from the messenger object to .NET handlers. The first
    /// handler added connects a sink to the object's connection point; removing the last one, or
    /// Dispose, disconnects it.
    /// </summary>
    public sealed class DMsgrSessionEvents_EventProvider : IDisposable
    {
        /// <summary>
        /// One connection for the ten session events; the sink is created only on the first add.
        /// </summary>
        private readonly EventConnection<DMsgrSessionEvents_SinkHelper> connection;

        public DMsgrSessionEvents_EventProvider(IConnectionPointContainer messenger)
        {
            // Uses the GUID of DMsgrSessionEvents. Those raising events at that point reach this
            // provider's sink once one is advised.
            this.connection = new EventConnection<DMsgrSessionEvents_SinkHelper>(
                messenger, typeof(DMsgrSessionEvents).GUID, () => new DMsgrSessionEvents_SinkHelper());
        }

        /// <summary>
        /// Unadvises the session sink. Leaving a using block that wraps the provider calls this
        /// even when handlers are still attached.
        /// </summary>
        public void Dispose()
        {
            this.connection.Disconnect();
        }

        public event DMsgrSessionEvents_OnStateChangedEventHandler OnStateChanged
        {
            add { this.connection.Connect().m_OnStateChangedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnStateChangedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionEvents_OnAppNotPresentEventHandler OnAppNotPresent
        {
            add { this.connection.Connect().m_OnAppNotPresentDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAppNotPresentDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionEvents_OnAcceptedEventHandler OnAccepted
        {
            add { this.connection.Connect().m_OnAcceptedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnAcceptedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionEvents_OnDeclinedEventHandler OnDeclined
        {
            add { this.connection.Connect().m_OnDeclinedDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnDeclinedDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionEvents_OnCancelledEventHandler OnCancelled
        {
            add { this.connection.Connect().m_OnCancelledDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnCancelledDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Handlers receive the code and message exactly as the event is raised on the sink.
        /// </summary>
        public event DMsgrSessionEvents_OnTerminationEventHandler OnTermination
        {
            add { this.connection.Connect().m_OnTerminationDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnTerminationDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        public event DMsgrSessionEvents_OnReadyToLaunchEventHandler OnReadyToLaunch
        {
            add { this.connection.Connect().m_OnReadyToLaunchDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnReadyToLaunchDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// enableLaunch is passed by ref, so handlers can change it. When several handlers are
        /// attached, the last one to write it decides its final value.
        /// </summary>
        public event DMsgrSessionEvents_BeforeAppLaunchEventHandler BeforeAppLaunch
        {
            add { this.connection.Connect().m_BeforeAppLaunchDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_BeforeAppLaunchDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Its data string is handed to handlers unchanged.
        /// </summary>
        public event DMsgrSessionEvents_OnContextDataEventHandler OnContextData
        {
            add { this.connection.Connect().m_OnContextDataDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnContextDataDelegate -= value;
                this.connection.DisconnectIfUnused();
            }
        }

        /// <summary>
        /// Its error is a bare int.
        /// </summary>
        public event DMsgrSessionEvents_OnSendErrorEventHandler OnSendError
        {
            add { this.connection.Connect().m_OnSendErrorDelegate += value; }
            remove
            {
                if (this.connection.Sink != null)
                    this.connection.Sink.m_OnSendErrorDelegate -= value;
                // After the last handler of the last event with any is removed, this call finds no
                // delegate field set and unadvises the sink.
                this.connection.DisconnectIfUnused();
            }
        }
    }
}
