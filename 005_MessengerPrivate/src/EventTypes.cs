/*
 * Declares three dispatch-only event interfaces, the two enums their events carry, and one
 * delegate type per event method. Each interface's Guid attribute is read through typeof(...).GUID
 * by the providers and passed to FindConnectionPoint, so changing a GUID changes which connection
 * point is advised. InterfaceIsIDispatch means the interfaces are called through IDispatch rather
 * than by vtable slot. Each delegate has the same parameters as the interface method it stands
 * for, and the providers expose these delegates as their event types.
 */
namespace MessengerPrivate
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Private events of the messenger program. Each event interface is found at the program's
    /// connection point by its GUID.
    /// </summary>
    [Guid("b0ebd10f-d164-4ea0-84c4-1873ee8a4a68"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface DMessengerPrivateEvents
    {
        /// <summary>
        /// Parameters of this interface are named only by position; their meaning is not stated in
        /// this code.
        /// </summary>
        void OnLockChallenge(int a, string b);
        void OnLockResult(int a, bool b);
        void OnLockEnable(bool a);
        /// <summary>
        /// LockStatus has no named members, so any value arrives as a bare number cast to the enum,
        /// and its ToString prints that number.
        /// </summary>
        void OnLockStatusChanged(LockStatus a);
        /// <summary>
        /// b is by ref, so the receiving side can write a value back to the caller.
        /// </summary>
        void OnAlertReceived(string a, ref bool b);
        /// <summary>
        /// b is typed as object, so handlers must cast it themselves.
        /// </summary>
        void OnContactListAdd(int a, object b);
    }

    /// <summary>
    /// Events of the messenger program's session manager.
    /// </summary>
    [Guid("f101c1c1-c232-444f-8ade-b6729ee5b097"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface DMsgrSessionManagerEvents
    {
        /// <summary>
        /// c is by ref, like the by-ref flag of OnAlertReceived.
        /// </summary>
        void OnInvitation(object a, string b, ref bool c);
        void OnAppRegistered(string a);
        void OnAppUnRegistered(string a);
        void OnLockChallenge(int a, string b);
        void OnLockResult(int a, bool b);
        void OnLockEnable(bool a);
        void OnLockStatusChanged(LockStatus a);
        /// <summary>
        /// The only method of this interface that takes no arguments.
        /// </summary>
        void OnAppShutdown();
    }

    /// <summary>
    /// Events of one messenger session.
    /// </summary>
    [Guid("dcb40007-fe06-40db-9fcf-9e245ca2b134"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface DMsgrSessionEvents
    {
        /// <summary>
        /// SESSION_STATE has no named members, so a state arrives as a plain number cast to the
        /// enum.
        /// </summary>
        void OnStateChanged(SESSION_STATE state);
        void OnAppNotPresent(string appName, string appUrl);
        void OnAccepted(string data);
        void OnDeclined(string data);
        void OnCancelled(string data);
        /// <summary>
        /// The example raises this event with a code of 3 and a text message.
        /// </summary>
        void OnTermination(int code, string message);
        void OnReadyToLaunch();
        /// <summary>
        /// enableLaunch is by ref; a handler can set it before the call returns.
        /// </summary>
        void BeforeAppLaunch(ref bool enableLaunch);
        void OnContextData(string data);
        void OnSendError(int error);
    }

    /// <summary>
    /// Passed through from the messenger program as it is.
    /// </summary>
    public enum LockStatus
    {
    }

    /// <summary>
    /// Passed through from the messenger program as it is.
    /// </summary>
    public enum SESSION_STATE
    {
    }

    /// <summary>
    /// Delegates for DMessengerPrivateEvents, in the same order and with the same parameters as its
    /// methods.
    /// </summary>
    public delegate void DMessengerPrivateEvents_OnLockChallengeEventHandler(int a, string b);
    public delegate void DMessengerPrivateEvents_OnLockResultEventHandler(int a, bool b);
    public delegate void DMessengerPrivateEvents_OnLockEnableEventHandler(bool a);
    public delegate void DMessengerPrivateEvents_OnLockStatusChangedEventHandler(LockStatus a);
    public delegate void DMessengerPrivateEvents_OnAlertReceivedEventHandler(string a, ref bool b);
    public delegate void DMessengerPrivateEvents_OnContactListAddEventHandler(int a, object b);

    /// <summary>
    /// Delegates for DMsgrSessionManagerEvents. The lock delegates match those above in shape but
    /// are distinct types.
    /// </summary>
    public delegate void DMsgrSessionManagerEvents_OnInvitationEventHandler(object a, string b, ref bool c);
    public delegate void DMsgrSessionManagerEvents_OnAppRegisteredEventHandler(string a);
    public delegate void DMsgrSessionManagerEvents_OnAppUnRegisteredEventHandler(string a);
    public delegate void DMsgrSessionManagerEvents_OnLockChallengeEventHandler(int a, string b);
    public delegate void DMsgrSessionManagerEvents_OnLockResultEventHandler(int a, bool b);
    public delegate void DMsgrSessionManagerEvents_OnLockEnableEventHandler(bool a);
    public delegate void DMsgrSessionManagerEvents_OnLockStatusChangedEventHandler(LockStatus a);
    public delegate void DMsgrSessionManagerEvents_OnAppShutdownEventHandler();

    /// <summary>
    /// Delegates for DMsgrSessionEvents. Parameter names follow the interface methods.
    /// </summary>
    public delegate void DMsgrSessionEvents_OnStateChangedEventHandler(SESSION_STATE state);
    public delegate void DMsgrSessionEvents_OnAppNotPresentEventHandler(string appName, string appUrl);
    public delegate void DMsgrSessionEvents_OnAcceptedEventHandler(string data);
    public delegate void DMsgrSessionEvents_OnDeclinedEventHandler(string data);
    public delegate void DMsgrSessionEvents_OnCancelledEventHandler(string data);
    public delegate void DMsgrSessionEvents_OnTerminationEventHandler(int code, string message);
    public delegate void DMsgrSessionEvents_OnReadyToLaunchEventHandler();
    /// <summary>
    /// The ref parameter matches BeforeAppLaunch, so a handler's write is visible to the caller.
    /// </summary>
    public delegate void DMsgrSessionEvents_BeforeAppLaunchEventHandler(ref bool enableLaunch);
    public delegate void DMsgrSessionEvents_OnContextDataEventHandler(string data);
    public delegate void DMsgrSessionEvents_OnSendErrorEventHandler(int error);
}
