/*
 * Displays live IPv4 byte counters for one network interface. The creator supplies the interface
 * in the constructor and fills the initial text. Once the control loads, a DispatcherTimer
 * re-reads the Sent and Received totals every five seconds until the control unloads. Each total
 * is formatted with 1024-based units.
 */
using System;
using System.Net.NetworkInformation;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;
using System.Windows.Threading;

namespace NetMonitor
{
    /// <summary>
    /// Interaction logic for Item.xaml
    /// </summary>
    public partial class Item : UserControl
    {

        NetworkInterface ni;
        DispatcherTimer timer;

        public Item(NetworkInterface ni)
        {
            this.InitializeComponent();
            this.ni = ni;
        }
        private void StackPanel_Loaded(object sender, RoutedEventArgs e)
        {
            timer = new DispatcherTimer();
            timer.Interval = TimeSpan.FromSeconds(5);
            // DispatcherTimer raises Tick on the UI dispatcher thread, so the handler can write to
            // the TextBlocks directly.
            timer.Tick += new EventHandler(timer_Tick);
            timer.Start();
        }

        void timer_Tick(object sender, EventArgs e)
        {
            // The statistics are fetched again on every tick because they are cumulative totals
            // since the interface started.
            Sent.Text = "Sent: " + GetStringRepresentation(ni.GetIPv4Statistics().BytesSent);
            Received.Text = "Received: " + GetStringRepresentation(ni.GetIPv4Statistics().BytesReceived);
        }

        /// <summary>
        /// Scales by powers of 1024 and rounds to two decimals, for example 1536 gives 1536/1024 =
        /// 1.5, shown as "1.5 Kb".
        /// </summary>
        private string GetStringRepresentation(Int64 unit)
        {
            if (unit < 1024)
            {
                return unit + " b";
            }
            else if (unit < 1024 * 1024)
            {
                return Math.Round(unit/1024d,2) + " Kb";
            }
            else if (unit < 1024 * 1024 * 1024)
            {
                return Math.Round(unit/1024d/1024d,2) + " Mb";
            }
            {
                return Math.Round(unit/1024d/1024d/1024d,2) + " Gb";
            }
        }

        private void StackPanel_Unloaded(object sender, RoutedEventArgs e)
        {
            // Stops the ticks so no further updates run after the control leaves the visual tree.
            timer.Stop();
        }
    }
}
