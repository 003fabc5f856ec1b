/*
 * Builds the network panel with one Item per interface, skipping tunnel and loopback adapters, and
 * adds each to Root. The constructor only loads the XAML, so Load must be called afterwards; Tile
 * does this. If no network is available, the panel stays empty. Each Item gets its name, type,
 * speed and current byte totals here, and later refreshes only Sent and Received itself.
 */
using System;
using System.Net.NetworkInformation;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;
using TileLib;

namespace NetMonitor
{
    /// <summary>
    /// Interaction logic for Main.xaml
    /// </summary>
    public partial class NetMonitor : UserControl
    {
        public NetMonitor()
        {
            InitializeComponent();
        }

        public void Load()
        {
            // GetIsNetworkAvailable gates the whole listing; when it returns false, no interfaces
            // are enumerated at all.
            Boolean isConnected = NetworkInterface.GetIsNetworkAvailable();

            if (isConnected)
            {
                NetworkInterface[] interfaces = NetworkInterface.GetAllNetworkInterfaces();
                Item item;
                foreach (NetworkInterface ni in interfaces)
                {
                    // Only tunnel and loopback types are excluded; all other adapters get an Item.
                    if (ni.NetworkInterfaceType != NetworkInterfaceType.Tunnel && ni.NetworkInterfaceType != NetworkInterfaceType.Loopback)
                    {
                        item = new Item(ni);
                        item.ItemName.Text = ni.Name;
                        item.Type.Text = "Type: " + ni.NetworkInterfaceType.ToString();
                        // The speed goes through the same 1024-based formatter, for example
                        // 100000000 / 1048576 ≈ 95.37, shown as "Speed:95.37 Mb/s".
                        item.Speed.Text = "Speed:" + GetStringRepresentation(ni.Speed) + "/s";
                        // Filled here so the counters show values before the Item's first
                        // five-second tick.
                        item.Sent.Text = "Sent: " + GetStringRepresentation(ni.GetIPv4Statistics().BytesSent);
                        item.Received.Text = "Received: " + GetStringRepresentation(ni.GetIPv4Statistics().BytesReceived);
                        Root.Children.Add(item);
                    }
                }                
            }
        }

        /// <summary>
        /// Any value of 1073741824 or more reaches the final block, for example 3221225472 gives "3
        /// Gb".
        /// </summary>
        private string GetStringRepresentation(Int64 unit)
        {
            if (unit < 1024)
            {
                return unit + " b";
            }
            else if (unit < 1024 * 1024)
            {
                return Math.Round(unit / 1024d, 2) + " Kb";
            }
            else if (unit < 1024 * 1024 * 1024)
            {
                return Math.Round(unit / 1024d / 1024d, 2) + " Mb";
            }
            {
                return Math.Round(unit / 1024d / 1024d / 1024d, 2) + " Gb";
            }
        }
    }
}
