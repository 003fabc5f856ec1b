using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using System.Windows.Threading;

namespace SlideShow
{
    /// <summary>
    /// Interaction logic for SlideShow.xaml
    /// </summary>
    public partial class SlideShow : UserControl
    {
        private static readonly string[] pictureExtensions = { ".jpg", ".jpeg", ".png", ".bmp", ".gif" };

        /// <summary>
        /// The options panel; the folder and the interval are read from it at each picture.
        /// </summary>
        public Options options;
        private DispatcherTimer timer = new DispatcherTimer();
        private int index = -1;

        public SlideShow()
        {
            InitializeComponent();
            options = new Options();
            options.DirectoryTextBox.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
            options.IntervalTextBox.Text = "5";
            options.EffectComboBox.Items.Add("Fade");
            options.EffectComboBox.Items.Add("Slide");
            options.EffectComboBox.SelectedIndex = 0;
            // The check box starts unchecked, so the effect list starts disabled.
            options.EffectComboBox.IsEnabled = false;
            timer.Interval = TimeSpan.FromSeconds(5);
            timer.Tick += new EventHandler(timer_Tick);
            // Wired here, as the markup compiler cannot name this class, which shares its name
            // with its namespace.
            Loaded += new RoutedEventHandler(UserControl_Loaded);
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            ShowNextPicture();
            timer.Start();
        }

        private void timer_Tick(object sender, EventArgs e)
        {
            ShowNextPicture();
        }

        /// <summary>
        /// Shows the folder's next picture in name order, starting again after the last. An
        /// interval that is not a positive whole number keeps the last one.
        /// </summary>
        private void ShowNextPicture()
        {
            int seconds;
            if (int.TryParse(options.IntervalTextBox.Text, out seconds) && seconds > 0)
                timer.Interval = TimeSpan.FromSeconds(seconds);

            string folder = options.DirectoryTextBox.Text;
            string[] pictures = Directory.Exists(folder)
                ? Directory.GetFiles(folder)
                    .Where(f => pictureExtensions.Contains(Path.GetExtension(f).ToLowerInvariant()))
                    .OrderBy(f => Path.GetFileName(f), StringComparer.OrdinalIgnoreCase).ToArray()
                : new string[0];
            if (pictures.Length == 0)
            {
                Picture.Source = null;
                return;
            }
            index = (index + 1) % pictures.Length;

            BitmapImage image = new BitmapImage();
            image.BeginInit();
            // Loaded at once, so the file is not kept open.
            image.CacheOption = BitmapCacheOption.OnLoad;
            image.UriSource = new Uri(pictures[index]);
            image.EndInit();
            Picture.Source = image;

            if (options.UseTransitionsCheckBox.IsChecked == true)
            {
                Duration duration = new Duration(TimeSpan.FromSeconds(0.5));
                if ((string)options.EffectComboBox.SelectedItem == "Slide")
                    PictureOffset.BeginAnimation(TranslateTransform.XProperty, new DoubleAnimation(ActualWidth, 0, duration));
                else
                    Picture.BeginAnimation(OpacityProperty, new DoubleAnimation(0, 1, duration));
            }
        }

        public void Unload()
        {
            timer.Stop();
        }
    }
}
