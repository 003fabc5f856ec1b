/*
 * Checks the event providers that wrap three sink interfaces on a MessengerObject. Adding a
 * handler leaves one sink advised on the object. The tests fetch that sink through Sinks<T>() and
 * call it directly as the object would, and each call must reach the handler with its arguments.
 * Further tests cover ref flags, removing the last handler, and Dispose, and the last two must
 * leave no sink advised.
 */
using System.Linq;
using MessengerPrivate;
using MessengerProgram;
using Xunit;

namespace Tiles.Tests.MessengerPrivate
{
    public class EventProviderTests
    {
        /// <summary>
        /// xUnit builds a new instance of this class for each test, so each test gets its own
        /// MessengerObject and sees no sinks left from another test.
        /// </summary>
        private readonly MessengerObject messenger = new MessengerObject();

        [Fact]
        public void PrivateEventsReachTheirHandlerWithTheirArguments()
        {
            var provider = new DMessengerPrivateEvents_EventProvider(messenger);
            string received = null;
            provider.OnLockChallenge += (a, b) => received = a + ":" + b;

            // The sink is called as the messenger would call it, and the provider must pass both
            // arguments on to the handler in order.
            messenger.Sinks<DMessengerPrivateEvents>().Single().OnLockChallenge(7, "challenge");

            Assert.Equal("7:challenge", received);
        }

        [Fact]
        public void SessionManagerEventsReachTheirHandlerWithTheirArguments()
        {
            var provider = new DMsgrSessionManagerEvents_EventProvider(messenger);
            string received = null;
            provider.OnAppRegistered += a => received = a;

            messenger.Sinks<DMsgrSessionManagerEvents>().Single().OnAppRegistered("{app}");

            Assert.Equal("{app}", received);
        }

        [Fact]
        public void SessionEventsReachTheirHandlerWithTheirArguments()
        {
            var provider = new DMsgrSessionEvents_EventProvider(messenger);
            string received = null;
            provider.OnAppNotPresent += (name, url) => received = name + " " + url;

            messenger.Sinks<DMsgrSessionEvents>().Single().OnAppNotPresent("Game", "http://example.com/game");

            Assert.Equal("Game http://example.com/game", received);
        }

        [Fact]
        public void ARefFlagThatAHandlerWritesReachesTheRaiserAndIsKeptWithoutOne()
        {
            var session = new DMsgrSessionEvents_EventProvider(messenger);
            // This handler clears the flag. The manager gets its OnAppShutdown handler only so
            // that its sink exists, which leaves OnInvitation raised with no handler of its own.
            session.BeforeAppLaunch += (ref bool enableLaunch) => enableLaunch = false;
            var manager = new DMsgrSessionManagerEvents_EventProvider(messenger);
            manager.OnAppShutdown += () => { };

            bool launch = true;
            messenger.Sinks<DMsgrSessionEvents>().Single().BeforeAppLaunch(ref launch);
            bool accept = true;
            // No OnInvitation handler is attached, so accept must keep the true the caller passed
            // in.
            messenger.Sinks<DMsgrSessionManagerEvents>().Single().OnInvitation(null, "{app}", ref accept);

            Assert.False(launch);
            Assert.True(accept);
        }

        [Fact]
        public void RemovingTheLastHandlerUnadvisesTheSink()
        {
            var provider = new DMessengerPrivateEvents_EventProvider(messenger);
            int calls = 0;
            DMessengerPrivateEvents_OnLockEnableEventHandler onLockEnable = a => calls++;
            DMessengerPrivateEvents_OnLockResultEventHandler onLockResult = (a, b) => calls++;
            provider.OnLockEnable += onLockEnable;
            provider.OnLockResult += onLockResult;
            // The sink is kept before removal so it can still be called once it is unadvised.
            DMessengerPrivateEvents sink = messenger.Sinks<DMessengerPrivateEvents>().Single();

            provider.OnLockEnable -= onLockEnable;
            // OnLockResult still has a handler, so the single sink stays advised.
            Assert.Single(messenger.Sinks<DMessengerPrivateEvents>());
            // The stand-in refuses a cookie that its Advise did not give.
            provider.OnLockResult -= onLockResult;
            Assert.Empty(messenger.Sinks<DMessengerPrivateEvents>());
            // The sink is called after it has been unadvised, and calls staying at 0 shows that
            // neither removed handler runs.
            sink.OnLockEnable(true);
            sink.OnLockResult(1, true);

            Assert.Equal(0, calls);
        }

        [Fact]
        public void DisposeUnadvisesTheSink()
        {
            var provider = new DMsgrSessionEvents_EventProvider(messenger);
            provider.OnReadyToLaunch += () => { };

            // Dispose must unadvise the sink even though a handler is still attached.
            provider.Dispose();

            Assert.Empty(messenger.Sinks<DMsgrSessionEvents>());
        }
    }
}
