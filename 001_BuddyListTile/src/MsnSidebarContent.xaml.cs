/*
 * Sidebar body that lists the messenger contacts, rebuilding the list on load and every five
 * seconds from a background-priority dispatcher timer. Each pass creates a new MessengerClass in
 * msn, shows the offline grid, the contact panel or the no-contacts grid, and recreates one
 * ContactControl per contact. Double-clicking a row opens a conversation window for that row's
 * contact. The sign-in and open-messenger handlers use the msn from the latest pass, so they
 * depend on Refresh having run at least once.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using MessengerAPI;
using System.Windows.Threading;

namespace BuddyListTile
{
	public enum ContactStatus
	{
		Online,
		Offline,
		Busy,
		Away,
		Idle
	}
    /// <summary>
    /// Interaction logic for MsnSidebarContent.xaml
    /// </summary>
    public partial class MsnSidebarContent : UserControl
	{
        /// <summary>
        /// Replaced on every Refresh and null until the first one.
        /// </summary>
        public MessengerAPI.MessengerClass msn;
		public MsnSidebarContent()
		{
			InitializeComponent();

            // DispatcherTimer ticks run on the dispatcher's thread, so Refresh can change child
            // controls directly from the tick.
            refresher.Interval = TimeSpan.FromSeconds(5);
            refresher.Tick += OnRefresherTick;
            refresher.Start();
        }
        /// <summary>
        /// Field initializers run before the constructor body, so the timer already exists when the
        /// constructor sets its interval and starts it.
        /// </summary>
        DispatcherTimer refresher = new DispatcherTimer(DispatcherPriority.Background);
        private void OnRefresherTick(object sender, EventArgs e)
        {
            Refresh();
        }
        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            Refresh();
        }
        private void OnDoubleClick(object sender, MouseButtonEventArgs e)
		{
        }
        /// <summary>
        /// Rebuilds the whole list each pass. When offline, the sign-in link replaces the list, and when
        /// signed in with no contacts, the "Open Messenger" link.
        /// Every contact then gets a fresh control with its own double-click handler.
        /// </summary>
        private void Refresh()
        {
            this.msn = new MessengerAPI.MessengerClass();
            if (this.msn.MyStatus == MISTATUS.MISTATUS_OFFLINE)
            {
                // Offline hides the list; the loop below still runs over MyContacts.
                this.offlineGrid.Visibility = System.Windows.Visibility.Visible;
                this.body.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.offlineGrid.Visibility = System.Windows.Visibility.Collapsed;
                // Setting body visible on every signed-in pass undoes an earlier collapse by the
                // no-contacts case once contacts appear.
                this.body.Visibility = Visibility.Visible;
            }

            // Without clearing, each pass would append another copy of every contact row.
            this.body.Children.Clear();
            foreach (IMessengerContact contact in (IMessengerContacts)this.msn.MyContacts)
            {
                ContactControl item = new ContactControl(contact);
                // Each new row gets the handler; rows dropped by Clear are not reused.
                item.MouseDoubleClick += OnContactDoubleClick;
                this.body.Children.Add(item);                
            }

            // Signed in with no contacts, the "Open Messenger" link replaces the empty list.
            if (this.msn.MyStatus != MISTATUS.MISTATUS_OFFLINE && this.body.Children.Count == 0)
            {
                this.noContactsGrid.Visibility = Visibility.Visible;
                this.body.Visibility = Visibility.Collapsed;
            }
            else
            {
                // When offline, body stays collapsed from the first branch and only the
                // no-contacts grid is hidden here.
                this.noContactsGrid.Visibility = Visibility.Collapsed;
            }
        }
		private void OnContactDoubleClick(object sender, MouseButtonEventArgs e)
		{
            // The sender is the ContactControl the handler was attached to in Refresh, so its
            // Contact identifies the person to message.
            ContactControl control = sender as ContactControl;
            BeginConversation(control.Contact);
        }
        private void BeginConversation(IMessengerContact contact)
        {
            // InstantMessage returns an object that is cast to IMessengerWindow so that Show can
            // be called on it.
            IMessengerWindow window = this.msn.InstantMessage(contact) as IMessengerWindow;
            window.Show();
        }
        private void OnSignInButtonClick(object sender, MouseButtonEventArgs e)
        {
            // Acts on the MessengerClass created by the most recent Refresh.
            this.msn.AutoSignin();
        }
        private void OnOpenWlmButtonClick(object sender, MouseButtonEventArgs e) 
        { 
            // Shows the main messenger window, cast to IMessengerWindow in the same way as the
            // conversation window.
            IMessengerWindow window = this.msn.Window as IMessengerWindow;
            window.Show();
        }
	}
}
