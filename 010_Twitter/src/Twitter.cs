using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using Twitterizer.Framework;
using System.Windows.Media.Animation;
using System.Windows.Input;
using System.Windows.Threading;
using System.Threading;
using System.Runtime.InteropServices;
using System.Windows.Documents;

namespace Twitter {
    public partial class Twitter : System.Windows.Controls.UserControl, System.Windows.Markup.IComponentConnector {
        /// <summary>
        /// This is null until Login runs. Each login replaces it, and every ShowFlyout request
        /// passes it out.
        /// </summary>
        private Twitterizer.Framework.Twitter t;

        public event ShowFlyoutDelegate ShowFlyout;

        public Options options;
        public DispatcherTimer timer = new DispatcherTimer();
        /// <summary>
        /// This is the number of posts requested per fetch, and the number of items kept in the
        /// panel after its first two children.
        /// </summary>
        public int tweetsCount = 10;

        public Twitter() {
            this.InitializeComponent();
        }

        /// <summary>
        /// Must run before options or the timer are used.
        /// </summary>
        public void Load() {
            options = new Options();

            options.Loaded += new RoutedEventHandler(options_Loaded);
            options.Unloaded += new RoutedEventHandler(options_Unloaded);
            timer.Interval = TimeSpan.FromSeconds(10);
            timer.Tick += new EventHandler(timer_Tick);
        }

        /// <summary>
        /// Runs each time the options panel is shown, so its boxes start from the values in effect.
        /// </summary>
        void options_Loaded(object sender, RoutedEventArgs e) {
            options.UpdateTimeTextBox.Text = timer.Interval.TotalSeconds.ToString();
            options.TweetsCountTextBox.Text = tweetsCount.ToString();
        }

        void options_Unloaded(object sender, RoutedEventArgs e) {

            int a;
            // Values are read back when the panel closes; like the saved settings, they must be
            // above zero. A running timer is restarted, so the new interval counts from now; before
            // sign-in it stays stopped.
            if (Int32.TryParse(options.UpdateTimeTextBox.Text, out a) && a > 0) {
                timer.Interval = TimeSpan.FromSeconds(a);
                if (timer.IsEnabled) {
                    timer.Stop();
                    timer.Start();
                }
            } else {
                // Invalid input is rejected with a message, and the box is reset to the value
                // still in effect.
                MessageBox.Show("Interval must be a positive integer!");
                options.UpdateTimeTextBox.Text = timer.Interval.TotalSeconds.ToString();
            }

            if (Int32.TryParse(options.TweetsCountTextBox.Text, out a) && a > 0) {
                tweetsCount = a;
            } else {
                MessageBox.Show("Tweets count must be a positive integer!");
                options.TweetsCountTextBox.Text = tweetsCount.ToString();
            }
        }

        /// <summary>
        /// Each tick fetches the timeline again at the current interval.
        /// </summary>
        void timer_Tick(object sender, EventArgs e) {
            Update();
        }

        public void Unload() {
            timer.Stop();
        }

        private void UserNameTextBox_KeyDown(object sender, System.Windows.Input.KeyEventArgs e) {
            if (e.Key == Key.Enter && !string.IsNullOrEmpty(this.UserNameTextBox.Text) && !string.IsNullOrEmpty(this.PasswordBox.Password)) {
                Login();
            }
        }

        /// <summary>
        /// The clicked item's user name becomes the flyout's reply target.
        /// </summary>
        private void item_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            this.ShowFlyout(((Item)sender).UserName.Text, t);
        }

        void h_RequestNavigate(object sender, System.Windows.Navigation.RequestNavigateEventArgs e) {
            // Opens the link with the shell's default handler; a show command of 1 shows the
            // window normally.
            ShellExecute(IntPtr.Zero, "open", e.Uri.ToString(), "", "", 1);
        }

        /// <summary>
        /// No refresh runs until the login fade has finished.
        /// </summary>
        private void DoubleAnimation_Completed(object sender, EventArgs e) {
            LoginPanel.Visibility = Visibility.Collapsed;
            TweetsPanel.Visibility = Visibility.Visible;
            timer.Start();
        }

        private void LoginButton_MouseEnter(object sender, System.Windows.Input.MouseEventArgs e) {
            this.LoginButton.TextDecorations = System.Windows.TextDecorations.Underline;
        }

        private void LoginButton_MouseLeave(object sender, System.Windows.Input.MouseEventArgs e) {
            this.LoginButton.TextDecorations = null;
        }

        private void LoginButton_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            if (!string.IsNullOrEmpty(UserNameTextBox.Text) && !string.IsNullOrEmpty(PasswordBox.Password))
                Login();
        }

        void Login() {
            // This replaces any earlier client, and later refreshes and flyouts use the new one.
            t = new Twitterizer.Framework.Twitter(UserNameTextBox.Text, PasswordBox.Password);

            // The fade starts at once while posts load in the background. On failure the catch
            // stops the fade and the timer, so no refresh runs, and shows the panel again.
            Storyboard sb = (Storyboard)TryFindResource("LoginAnim");
            sb.Begin();

            // The request runs off the UI thread. UI elements are created only inside
            // Dispatcher.Invoke, on the UI thread.
            ThreadStart ts = delegate() {
                try {

                    TwitterParameters p = new TwitterParameters();
                    p.Add(TwitterParameterNames.Count, tweetsCount);

                    // Each Invoke is synchronous, so posts are appended in the order the timeline
                    // returns them.
                    foreach (TwitterStatus status in t.Status.FriendsTimeline(p)) {
                        TweetsPanel.Dispatcher.Invoke(new Action(delegate() {
                            {
                                Item i = new Item();
                                i.UserName.Text = status.TwitterUser.UserName;
                                i.id = status.ID;
                                i.Time.Text = status.Created.ToShortTimeString();
                                if (status.Text.Contains("http://")) {
                                    string[] words = status.Text.Split(' ');
                                    foreach (string word in words) {
                                        if (word.StartsWith("http://") && Uri.TryCreate(word, UriKind.Absolute, out Uri uri)) {
                                            Hyperlink h = new Hyperlink();
                                            h.Foreground = System.Windows.Media.Brushes.LightBlue;

                                            h.Inlines.Add(word);
                                            h.RequestNavigate += new System.Windows.Navigation.RequestNavigateEventHandler(h_RequestNavigate);
                                            h.NavigateUri = uri;
                                            i.Text.Inlines.Add(h);
                                        } else
                                            i.Text.Inlines.Add(word);
                                        i.Text.Inlines.Add(" ");
                                    }
                                } else
                                    i.Text.Text = status.Text;
                                i.MouseLeftButtonUp += new System.Windows.Input.MouseButtonEventHandler(item_MouseLeftButtonUp);
                                TweetsPanel.Children.Add(i);
                            }
                        }));
                    }
                } catch (Exception e) { 
                    // BeginInvoke queues the panel reset on the UI thread without waiting. The
                    // message box then shows from the worker thread.
                    LoginPanel.Dispatcher.BeginInvoke(new Action(delegate() {
                        sb.Stop();
                        timer.Stop();
                        LoginPanel.Visibility = Visibility.Visible;
                        LoginPanel.Opacity = 1;
                    }));
                    MessageBox.Show(e.Message); 
                }
            };

            Thread thread = new Thread(ts);
            // The apartment must be set before Start, as SetApartmentState requires.
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();

            // The worker's Invoke calls wait for this method to return, so the trim sees the panel
            // as it was before this fetch. For example, with tweetsCount 10 and 15 children, 13 >
            // 10, so indices 14, 13 and 12 are removed, leaving 12.
            if (TweetsPanel.Children.Count - 2 > tweetsCount) { 
                for (int i = TweetsPanel.Children.Count - 1; i >= tweetsCount + 2; i--)
                    TweetsPanel.Children.RemoveAt(i);
            }
        }

        private void WriteTweetButton_MouseLeftButtonUp(object sender, MouseButtonEventArgs e) {
            this.ShowFlyout("", t);
        }

        /// <summary>
        /// Fetches the latest posts and inserts only those newer than the item at index 2, keeping
        /// the newest first.
        /// </summary>
        private void Update() {
            ThreadStart ts = delegate() {
                try {
                    TwitterParameters p = new TwitterParameters();
                    p.Add(TwitterParameterNames.Count, tweetsCount);
                    var statuses = t.Status.FriendsTimeline(p);

                    long lastTweetId = 0;
                    TweetsPanel.Dispatcher.Invoke(new Action(delegate() {
                        // Children[2] is taken as the newest item shown, and its id is the cut-off
                        // for new posts.
                        lastTweetId = ((Item)TweetsPanel.Children[2]).id;
                    }));                    

                    // Walks backwards and inserts each new post at index 2, so the one handled
                    // last ends on top. For example, ids [103, 102, 101] with top id 100 insert
                    // 101, then 102, then 103, leaving 103 first. Because Invoke is synchronous, i
                    // cannot change while the delegate runs.
                    for (int i = statuses.Count-1; i >= 0; i--) {
                        TweetsPanel.Dispatcher.Invoke(new Action(delegate() {
                            if (statuses[i].ID > lastTweetId) {
                                Item it = new Item();
                                it.UserName.Text = statuses[i].TwitterUser.UserName;
                                it.id = statuses[i].ID;
                                it.Time.Text = statuses[i].Created.ToShortTimeString();
                                if (statuses[i].Text.Contains("http://")) {
                                    string[] words = statuses[i].Text.Split(' ');
                                    foreach (string word in words) {
                                        if (word.StartsWith("http://") && Uri.TryCreate(word, UriKind.Absolute, out Uri uri)) {
                                            Hyperlink h = new Hyperlink();
                                            h.Foreground = System.Windows.Media.Brushes.LightBlue;

                                            h.Inlines.Add(word);
                                            h.RequestNavigate += new System.Windows.Navigation.RequestNavigateEventHandler(h_RequestNavigate);
                                            h.NavigateUri = uri;
                                            it.Text.Inlines.Add(h);
                                        } else
                                            it.Text.Inlines.Add(word);
                                        it.Text.Inlines.Add(" ");
                                    }
                                } else
                                    it.Text.Text = statuses[i].Text;
                                it.MouseLeftButtonUp += new System.Windows.Input.MouseButtonEventHandler(item_MouseLeftButtonUp);
                                TweetsPanel.Children.Insert(2, it);
                            }
                        }));
                    }
                } catch (Exception e) {
                    // A failed fetch only shows a message. The timer keeps running, so the next
                    // tick tries again.
                    MessageBox.Show(e.Message);                    
                }
            };

            Thread thread = new Thread(ts);
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            // This is the same trim as in Login. Posts added by this fetch are trimmed on a later
            // tick.
            if (TweetsPanel.Children.Count - 2 > tweetsCount) {
                for (int i = TweetsPanel.Children.Count - 1; i >= tweetsCount + 2; i--)
                    TweetsPanel.Children.RemoveAt(i);
            }
        }

        [DllImport("shell32.dll", EntryPoint = "ShellExecute")]
        private static extern IntPtr ShellExecute(
            IntPtr hwnd,
            string lpOperation,
            string lpFile,
            string lpParameters,
            string lpDirectory,
            int nShowCmd);

        /// <summary>
        /// Handlers receive the reply target name, which is empty for a new post, and the current
        /// client.
        /// </summary>
        public delegate void ShowFlyoutDelegate(string name, Twitterizer.Framework.Twitter t);
    }
}
