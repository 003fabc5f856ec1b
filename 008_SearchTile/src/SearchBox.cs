/*
 * Provides a sidebar search box that queries the Windows Search index as the user types and lists
 * up to five matching files with their small shell icons. The constructor opens one OLE DB
 * connection to the Search.CollatorDSO provider, and it stays open until the control's Unloaded
 * event closes it. Each text change restarts a 450 ms timer, so only a pause in typing reaches
 * timer_Tick. timer_Tick turns the text into SQL through AsqToSql, fills the shared DataSet and
 * builds a ResultItem for each of the first five rows. resizeTile then grows the panel by the
 * heights of the items shown, and each ResultItem opens its file when clicked.
 */
#region Using Directives

using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Controls;
using System.Data.OleDb;
using System.Data;
using System.Windows.Threading;
using System.Runtime.InteropServices;
using SearchAPI;

#endregion

namespace SearchTile
{
    public class SearchBox : StackPanel
    {
        /// <summary>
        /// Placeholder shown while the box is empty and unfocused; timer_Tick treats it like empty
        /// text, so it is never sent as a query.
        /// </summary>
        private const string defaultTxt = "Search for...";
        private const int imageSize = 16;
        /// <summary>
        /// Panel height with no results; resizeTile adds each shown item's height on top of this.
        /// </summary>
        private const double defaultHeight = 45;
        private const string uGUID = "{3c6a02b9-39c0-4dc4-8f67-805aaaaaea79}";
        private const string connectionString = "Provider=Search.CollatorDSO;Extended Properties='Application=Windows';";
        /// <summary>
        /// Shared by every query; the constructor opens it and SearchBox_Unloaded closes it.
        /// </summary>
        private OleDbConnection dc;
        TextBox search;

        /// <summary>
        /// Reused for every query: timer_Tick clears its rows before each fill and reads only
        /// Tables[0].
        /// </summary>
        DataSet data;
        DispatcherTimer timer;
        OleDbDataAdapter oleda;
        Grid results;

        public SearchBox()
        {
            Width = 165;
            Height = defaultHeight;

            VerticalAlignment = System.Windows.VerticalAlignment.Center;
            oleda = new OleDbDataAdapter();
            timer = new DispatcherTimer();
            // Debounce interval: any keystroke within 450 ms of the previous one postpones the
            // query.
            timer.Interval = TimeSpan.FromMilliseconds(450);
            timer.Tick += new EventHandler(timer_Tick);

            dc = new OleDbConnection(connectionString);
            // Opened during construction, so if the provider cannot be reached the exception comes
            // out of the constructor.
            dc.Open();
            
            data = new DataSet();

            Unloaded += new RoutedEventHandler(SearchBox_Unloaded);

            setUpSearchBox();
            results = new Grid();

            Children.Add(results);
            results.Margin = new Thickness(4, 0, 2, 0);
            // Pre-fills the five grid rows with blank items; ResultItem starts at height 0, so
            // they take no space, and the first tick's Clear removes them.
            for (int i = 0; i < 5; i++)
            {
                RowDefinition rd = new RowDefinition();
                rd.Height= new GridLength(1,GridUnitType.Auto);
                results.RowDefinitions.Add(rd);
                ResultItem r=new ResultItem();
              
                r.Margin=new Thickness(7,0,0,0);
                results.Children.Add(r);
                r.text.Foreground = Brushes.White;
                Grid.SetRow(r, i);
            }


        }

        private void setUpSearchBox()
        {
            search = new TextBox();
            search.Text = defaultTxt;
            search.Height = 26;
            search.GotFocus += new RoutedEventHandler(search_GotFocus);
            // Both focus events share one handler, which acts only when the sender is the text
            // box.
            search.GotKeyboardFocus += new KeyboardFocusChangedEventHandler(search_GotFocus);
            search.LostKeyboardFocus += new KeyboardFocusChangedEventHandler(search_LostFocus);
           
            Children.Add(search);

            search.Margin = new Thickness(8, 7, 8, 6);
            search.TextChanged += new TextChangedEventHandler(SearchBox_TextChanged);
            search.Background = new SolidColorBrush(Color.FromArgb(190, 255, 255, 255));
            search.BorderBrush = new SolidColorBrush(Color.FromArgb(255, 21, 28, 43));
            search.Foreground = new SolidColorBrush(Colors.Black);
            search.FontSize = 14;

        }
        void search_LostFocus(object sender, RoutedEventArgs e)
        {
            // Restoring the placeholder raises TextChanged and restarts the timer; the tick then
            // sees the placeholder and only clears the results.
            if (search.Text == "")
                search.Text = defaultTxt;
        }

        void search_GotFocus(object sender, RoutedEventArgs e)
        {
            if (sender == search)
                if (search.Text == defaultTxt)
                    search.Text = "";
        }

        private void SearchBox_Unloaded(object sender, RoutedEventArgs e)
        {
            dc.Close();
        }



        void SearchBox_TextChanged(object sender, EventArgs e)
        {
            // Stopping before starting resets the countdown, so the tick comes 450 ms after the
            // last change only.
            timer.Stop();
            timer.Start();
           
        }



        void timer_Tick(object sender, EventArgs e)
        {
            // Each tick runs once; it runs again only after another text change restarts the
            // timer.
            timer.Stop();
            // Old results go before any query, so empty or placeholder text leaves the list empty.
            results.Children.Clear();
            Height = defaultHeight;
            if ((search.Text != "") && (search.Text != defaultTxt))
            {
                data.Clear();
                oleda.SelectCommand = new OleDbCommand(AsqToSql(search.Text), dc);
                oleda.Fill(data);
                if (data.Tables[0].Rows.Count != 0)
                {
                    // i runs from 1 to 5 and addresses row i - 1, one grid row each; with 3 rows
                    // returned only i = 1, 2, 3 pass the check.
                    for (int i = 1; i < 6; i++)
                    {
                        if (data.Tables[0].Rows.Count > i - 1)
                        {
                            try
                            {
                                // The first column is parsed as a URI; if parsing or Update
                                // throws, that row is skipped, because r is added only after both
                                // succeed.
                                Uri res = new Uri(data.Tables[0].Rows[i - 1].ItemArray[0].ToString());
                                ResultItem r = new ResultItem();
                                r.Update(res);
                                results.Children.Add(r);
                                Grid.SetRow(r, i - 1);
                            }
                            catch { }
                        }
                    }
                }
            }
          
            resizeTile();
        }
        private void resizeTile()
        {
            // Example: three results at 18 each give 45 + 54 = 99.
            double h = defaultHeight;
            for (int i = 0; i < results.Children.Count; i++)
            {
                h += ((ResultItem)(results.Children[i])).Height;
            }
            Height = h;
        }

        //get ASQ Parser
        public string AsqToSql(string asq)
        {
            // A new search manager is made on each call; the SystemIndex catalog's query helper
            // converts the typed text into SQL that timer_Tick runs over dc.
            CSearchManager man = new CSearchManager();
            CSearchCatalogManager cat = (CSearchCatalogManager)(man.GetCatalog("SystemIndex"));
            CSearchQueryHelper queryHelper = (CSearchQueryHelper)(cat.GetQueryHelper());
            return queryHelper.GenerateSQLFromUserQuery(asq);
        }






        /// <summary>
        /// One result line: a small icon followed by the file name, hidden at height 0 until Update
        /// fills it in.
        /// </summary>
        public class ResultItem : StackPanel
        {
            public Image icon;
            public TextBlock text;
            string path;

            public ResultItem()
            {
                icon = new Image();
                text = new TextBlock();
                text.Foreground = Brushes.White;
                this.Orientation = Orientation.Horizontal;
                icon.Height = imageSize;
                icon.Width = imageSize;
                text.Margin = new Thickness(4, 0, 0, 0);
                Children.Add(icon);
                Children.Add(text);
                this.Height = 0;
                this.Cursor = Cursors.Hand;
                MouseLeftButtonUp += new MouseButtonEventHandler(ResultItem_MouseLeftButtonUp);
            }

            void ResultItem_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
            {
                try
                {
                    // Opens the file with its associated program; an empty path or a failed start
                    // is ignored.
                    System.Diagnostics.Process.Start(path);
                }
                catch { }
            }

            public void Update(Uri res)
            {
                // LocalPath serves both for launching on click and for the icon lookup below.
                path = res.LocalPath;
                // The last URI segment is unescaped for display, for example "My%20File.txt"
                // becomes "My File.txt".
                text.Text = Uri.UnescapeDataString(res.Segments[res.Segments.Length - 1]);

                //The FileInfo structure, this is what you'll use to tell it what icon you want
                SHFILEINFO i = new SHFILEINFO();

                //Get the small icon handle (SHGFI_ICON | SHGFI_SMALLICON)
                SHGetFileInfo(path, 0, ref i, (uint)Marshal.SizeOf(i),
                    0x101);


                BitmapSource bs = System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(i.hIcon, new Int32Rect(0, 0, imageSize, imageSize), BitmapSizeOptions.FromWidthAndHeight(imageSize, imageSize));
                // The bitmap holds a copy, so the icon handle that SHGetFileInfo made is released.
                DestroyIcon(i.hIcon);
                icon.Source = bs;

                // Makes the item visible; resizeTile adds this height to the panel.
                this.Height = 18;
            }

            //The SHGetFileInfo function retrieves information about an object in the file system,
            //such as a file, folder, directory, 
            [DllImport("shell32.dll", CharSet = CharSet.Auto)]
            public static extern IntPtr SHGetFileInfo(
            string pszPath, //A pointer to a null-terminated string of maximum length MAX_PATH that contains the full path and file name of the file from which to obtain information.
            uint dwFileAttributes, //A combination of one or more file attribute flags (FILE_ATTRIBUTE_ values)
            ref SHFILEINFO psfi, //A pointer to a SHFILEINFO structure to receive the file information.
            uint cbFileInfo,//The size, in bytes, of the SHFILEINFO structure pointed to by the psfi parameter.
            uint uFlags //The flags that specify the file information to retrieve.
            );

            [DllImport("user32.dll")]
            private static extern bool DestroyIcon(IntPtr hIcon);

            //This structure receives the file information from SHGetFileInfo; 
            //the fixed-size string buffers need the marshalAs attribute
            [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
            public struct SHFILEINFO
            {
                /// <summary>
                /// Field order and sizes must match the native structure, because Marshal.SizeOf of
                /// this struct is passed as the buffer size.
                /// </summary>
                public IntPtr hIcon;
                public int iIcon;
                public uint dwAttributes;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
                public string szDisplayName;
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
                public string szTypeName;
            }
        }
    }
}
