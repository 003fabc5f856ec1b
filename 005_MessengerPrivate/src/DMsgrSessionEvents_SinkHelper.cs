#pragma warning disable 1591

namespace MessengerPrivate
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None exposes no class interface to COM, so COM clients reach the object
    /// only through the interfaces it implements, and FHidden marks the type as hidden in type
    /// library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class DMsgrSessionEvents_SinkHelper : DMsgrSessionEvents
    {
        public DMsgrSessionEvents_OnStateChangedEventHandler m_OnStateChangedDelegate;
        public DMsgrSessionEvents_OnAppNotPresentEventHandler m_OnAppNotPresentDelegate;
        public DMsgrSessionEvents_OnAcceptedEventHandler m_OnAcceptedDelegate;
        public DMsgrSessionEvents_OnDeclinedEventHandler m_OnDeclinedDelegate;
        public DMsgrSessionEvents_OnCancelledEventHandler m_OnCancelledDelegate;
        public DMsgrSessionEvents_OnTerminationEventHandler m_OnTerminationDelegate;
        public DMsgrSessionEvents_OnReadyToLaunchEventHandler m_OnReadyToLaunchDelegate;
        public DMsgrSessionEvents_BeforeAppLaunchEventHandler m_BeforeAppLaunchDelegate;
        public DMsgrSessionEvents_OnContextDataEventHandler m_OnContextDataDelegate;
        public DMsgrSessionEvents_OnSendErrorEventHandler m_OnSendErrorDelegate;
        /// <summary>
        /// Starts at zero, and no method here reads or changes it, so any other value comes from
        /// code that assigns it.
        /// </summary>
        public int m_dwCookie;

        public void OnStateChanged(SESSION_STATE state)
        {
            if(this.m_OnStateChangedDelegate != null)
                this.m_OnStateChangedDelegate(state);
        }

        public void OnAppNotPresent(string appName, string appUrl)
        {
            if(this.m_OnAppNotPresentDelegate != null)
                this.m_OnAppNotPresentDelegate(appName, appUrl);
        }

        public void OnAccepted(string data)
        {
            if(this.m_OnAcceptedDelegate != null)
                this.m_OnAcceptedDelegate(data);
        }

        public void OnDeclined(string data)
        {
            if(this.m_OnDeclinedDelegate != null)
                this.m_OnDeclinedDelegate(data);
        }

        public void OnCancelled(string data)
        {
            if(this.m_OnCancelledDelegate != null)
                this.m_OnCancelledDelegate(data);
        }

        public void OnTermination(int code, string message)
        {
            if(this.m_OnTerminationDelegate != null)
                this.m_OnTerminationDelegate(code, message);
        }

        public void OnReadyToLaunch()
        {
            if(this.m_OnReadyToLaunchDelegate != null)
                this.m_OnReadyToLaunchDelegate();
        }

        /// <summary>
        /// The handler gets the same ref slot, so setting enableLaunch changes what the caller
        /// sees; with no handler the flag comes back as it was passed in.
        /// </summary>
        public void BeforeAppLaunch(ref bool enableLaunch)
        {
            if(this.m_BeforeAppLaunchDelegate != null)
                this.m_BeforeAppLaunchDelegate(ref enableLaunch);
        }

        public void OnContextData(string data)
        {
            if(this.m_OnContextDataDelegate != null)
                this.m_OnContextDataDelegate(data);
        }

        public void OnSendError(int error)
        {
            if(this.m_OnSendErrorDelegate != null)
                this.m_OnSendErrorDelegate(error);
        }

        /// <summary>
        /// Internal, so only this assembly can create sinks; every delegate starts null, leaving
        /// each event ignored until one is assigned.
        /// </summary>
        internal DMsgrSessionEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnStateChangedDelegate = null;
            this.m_OnAppNotPresentDelegate = null;
            this.m_OnAcceptedDelegate = null;
            this.m_OnDeclinedDelegate = null;
            this.m_OnCancelledDelegate = null;
            this.m_OnTerminationDelegate = null;
            this.m_OnReadyToLaunchDelegate = null;
            this.m_BeforeAppLaunchDelegate = null;
            this.m_OnContextDataDelegate = null;
            this.m_OnSendErrorDelegate = null;
        }
    }
}
