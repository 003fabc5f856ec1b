namespace MessengerPrivate
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Event sink helper for DMessengerPrivateEvents.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DMessengerPrivateEvents_SinkHelper : DMessengerPrivateEvents
    {
        
        /// <summary>
        /// OnLockChallenge delegate
        /// </summary>
        public DMessengerPrivateEvents_OnLockChallengeEventHandler m_OnLockChallengeDelegate;
        
        /// <summary>
        /// OnLockResult delegate
        /// </summary>
        public DMessengerPrivateEvents_OnLockResultEventHandler m_OnLockResultDelegate;
        
        /// <summary>
        /// OnLockEnable delegate
        /// </summary>
        public DMessengerPrivateEvents_OnLockEnableEventHandler m_OnLockEnableDelegate;
        
        /// <summary>
        /// OnLockStatusChanged delegate
        /// </summary>
        public DMessengerPrivateEvents_OnLockStatusChangedEventHandler m_OnLockStatusChangedDelegate;
        
        /// <summary>
        /// OnAlertReceived delegate
        /// </summary>
        public DMessengerPrivateEvents_OnAlertReceivedEventHandler m_OnAlertReceivedDelegate;
        
        /// <summary>
        /// OnContactListAdd delegate
        /// </summary>
        public DMessengerPrivateEvents_OnContactListAddEventHandler m_OnContactListAddDelegate;
        
        /// <summary>
        /// DMessengerPrivateEvents_OnLockChallengeEventHandler delegates OnLockChallenge to m_OnLockChallengeDelegate.
        /// </summary>
        public void OnLockChallenge(int a, string b)
        {
            // A callback that arrives with no handler attached is dropped quietly instead of
            // causing a null delegate call. Each field holds a single delegate that is assigned
            // directly, so assigning a new handler replaces any earlier one.
            if ((this.m_OnLockChallengeDelegate != null))
            {
                // Any exception thrown by the handler is not caught here, so it leaves this method
                // and reaches the caller of the callback.
                this.m_OnLockChallengeDelegate(a, b);
            }
        }
        
        /// <summary>
        /// DMessengerPrivateEvents_OnLockResultEventHandler delegates OnLockResult to m_OnLockResultDelegate.
        /// </summary>
        public void OnLockResult(int a, bool b)
        {
            if ((this.m_OnLockResultDelegate != null))
            {
                this.m_OnLockResultDelegate(a, b);
            }
        }
        
        /// <summary>
        /// DMessengerPrivateEvents_OnLockEnableEventHandler delegates OnLockEnable to m_OnLockEnableDelegate.
        /// </summary>
        public void OnLockEnable(bool a)
        {
            if ((this.m_OnLockEnableDelegate != null))
            {
                this.m_OnLockEnableDelegate(a);
            }
        }
        
        /// <summary>
        /// DMessengerPrivateEvents_OnLockStatusChangedEventHandler delegates OnLockStatusChanged to m_OnLockStatusChangedDelegate.
        /// </summary>
        public void OnLockStatusChanged(LockStatus a)
        {
            if ((this.m_OnLockStatusChangedDelegate != null))
            {
                // The LockStatus value is passed through unchanged; this sink applies no range
                // check.
                this.m_OnLockStatusChangedDelegate(a);
            }
        }
        
        /// <summary>
        /// DMessengerPrivateEvents_OnAlertReceivedEventHandler delegates OnAlertReceived to m_OnAlertReceivedDelegate.
        /// </summary>
        public void OnAlertReceived(string a, ref bool b)
        {
            if ((this.m_OnAlertReceivedDelegate != null))
            {
                // b is passed by reference, so a value the handler writes is what goes back to the
                // caller; with no handler attached, b keeps the value it arrived with.
                this.m_OnAlertReceivedDelegate(a, ref b);
            }
        }
        
        /// <summary>
        /// DMessengerPrivateEvents_OnContactListAddEventHandler delegates OnContactListAdd to m_OnContactListAddDelegate.
        /// </summary>
        public void OnContactListAdd(int a, object b)
        {
            // b arrives as a plain object and is passed on as is; any cast to a concrete type is
            // left to the handler.
            if ((this.m_OnContactListAddDelegate != null))
            {
                this.m_OnContactListAddDelegate(a, b);
            }
        }
        
        /// <summary>
        /// Constructor for the DMessengerPrivateEvents_SinkHelper object.
        /// </summary>
        internal DMessengerPrivateEvents_SinkHelper()
        {
            // Zero means no connection point cookie has been stored yet; the cookie is a plain
            // public field, so whatever code stores it must also keep it for undoing that
            // connection later.
            this.m_dwCookie = 0;
            // Every handler starts unset, so until one is assigned each matching callback does
            // nothing.
            this.m_OnLockChallengeDelegate = null;
            this.m_OnLockResultDelegate = null;
            this.m_OnLockEnableDelegate = null;
            this.m_OnLockStatusChangedDelegate = null;
            this.m_OnAlertReceivedDelegate = null;
            this.m_OnContactListAddDelegate = null;
        }
        
        /// <summary>
        /// Cookie to the connection point.
        /// </summary>
        public int m_dwCookie;
    }
    
    /// <summary>
    /// Event sink helper for DMsgrSessionManagerEvents.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DMsgrSessionManagerEvents_SinkHelper : DMsgrSessionManagerEvents
    {
        
        /// <summary>
        /// OnInvitation delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnInvitationEventHandler m_OnInvitationDelegate;
        
        /// <summary>
        /// OnAppRegistered delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnAppRegisteredEventHandler m_OnAppRegisteredDelegate;
        
        /// <summary>
        /// OnAppUnRegistered delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnAppUnRegisteredEventHandler m_OnAppUnRegisteredDelegate;
        
        /// <summary>
        /// OnLockChallenge delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnLockChallengeEventHandler m_OnLockChallengeDelegate;
        
        /// <summary>
        /// OnLockResult delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnLockResultEventHandler m_OnLockResultDelegate;
        
        /// <summary>
        /// OnLockEnable delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnLockEnableEventHandler m_OnLockEnableDelegate;
        
        /// <summary>
        /// OnLockStatusChanged delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnLockStatusChangedEventHandler m_OnLockStatusChangedDelegate;
        
        /// <summary>
        /// OnAppShutdown delegate
        /// </summary>
        public DMsgrSessionManagerEvents_OnAppShutdownEventHandler m_OnAppShutdownDelegate;
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnInvitationEventHandler delegates OnInvitation to m_OnInvitationDelegate.
        /// </summary>
        public void OnInvitation(object a, string b, ref bool c)
        {
            // a arrives as a plain object and is passed on unchanged, together with the string b.
            if ((this.m_OnInvitationDelegate != null))
            {
                // c is passed by reference, so a value the handler writes is what goes back to the
                // caller; with no handler attached, c keeps whatever the caller passed in.
                this.m_OnInvitationDelegate(a, b, ref c);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnAppRegisteredEventHandler delegates OnAppRegistered to m_OnAppRegisteredDelegate.
        /// </summary>
        public void OnAppRegistered(string a)
        {
            if ((this.m_OnAppRegisteredDelegate != null))
            {
                this.m_OnAppRegisteredDelegate(a);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnAppUnRegisteredEventHandler delegates OnAppUnRegistered to m_OnAppUnRegisteredDelegate.
        /// </summary>
        public void OnAppUnRegistered(string a)
        {
            if ((this.m_OnAppUnRegisteredDelegate != null))
            {
                this.m_OnAppUnRegisteredDelegate(a);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnLockChallengeEventHandler delegates OnLockChallenge to m_OnLockChallengeDelegate.
        /// </summary>
        public void OnLockChallenge(int a, string b)
        {
            // This class has its own lock challenge handler field; it is not shared with the
            // same-named field in DMessengerPrivateEvents_SinkHelper, so each sink needs its
            // handler attached separately.
            if ((this.m_OnLockChallengeDelegate != null))
            {
                this.m_OnLockChallengeDelegate(a, b);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnLockResultEventHandler delegates OnLockResult to m_OnLockResultDelegate.
        /// </summary>
        public void OnLockResult(int a, bool b)
        {
            if ((this.m_OnLockResultDelegate != null))
            {
                this.m_OnLockResultDelegate(a, b);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnLockEnableEventHandler delegates OnLockEnable to m_OnLockEnableDelegate.
        /// </summary>
        public void OnLockEnable(bool a)
        {
            if ((this.m_OnLockEnableDelegate != null))
            {
                this.m_OnLockEnableDelegate(a);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnLockStatusChangedEventHandler delegates OnLockStatusChanged to m_OnLockStatusChangedDelegate.
        /// </summary>
        public void OnLockStatusChanged(LockStatus a)
        {
            if ((this.m_OnLockStatusChangedDelegate != null))
            {
                this.m_OnLockStatusChangedDelegate(a);
            }
        }
        
        /// <summary>
        /// DMsgrSessionManagerEvents_OnAppShutdownEventHandler delegates OnAppShutdown to m_OnAppShutdownDelegate.
        /// </summary>
        public void OnAppShutdown()
        {
            // This callback takes no arguments and is dropped when no handler is attached.
            if ((this.m_OnAppShutdownDelegate != null))
            {
                this.m_OnAppShutdownDelegate();
            }
        }
        
        /// <summary>
        /// Constructor for the DMsgrSessionManagerEvents_SinkHelper object.
        /// </summary>
        internal DMsgrSessionManagerEvents_SinkHelper()
        {
            // Zero means no connection point cookie has been stored yet; the cookie is a plain
            // public field, so whatever code stores it must also keep it for undoing that
            // connection later.
            this.m_dwCookie = 0;
            // Every handler starts unset, so until one is assigned each matching callback does
            // nothing.
            this.m_OnInvitationDelegate = null;
            this.m_OnAppRegisteredDelegate = null;
            this.m_OnAppUnRegisteredDelegate = null;
            this.m_OnLockChallengeDelegate = null;
            this.m_OnLockResultDelegate = null;
            this.m_OnLockEnableDelegate = null;
            this.m_OnLockStatusChangedDelegate = null;
            this.m_OnAppShutdownDelegate = null;
        }
        
        /// <summary>
        /// Cookie to the connection point.
        /// </summary>
        public int m_dwCookie;
    }
}
