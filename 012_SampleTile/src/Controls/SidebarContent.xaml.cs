/*
 * Fills the sidebar with the current user's name and a bitmap picture when the control loads. The
 * picture's folder depends on the OS major version: below 6 it is the common application data
 * folder's User Account Pictures subfolder, otherwise the TEMP folder, and both paths end in
 * USERNAME plus ".bmp". The image is wrapped in a VisualBrush that fills UserPic, and the name
 * goes into User.
 */
namespace SampleTile.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using System.Windows.Media.Imaging;

    public partial class SidebarContent : UserControl
    {
        public SidebarContent()
        {
            this.InitializeComponent();
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            var OS = System.Environment.OSVersion;

            // Major version 6 is Windows Vista, so this branch covers earlier releases.
            if (OS.Version.Major < 6)
            {
                var User = System.Environment.GetEnvironmentVariable("USERNAME");

                var commonAppData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);

                var Picture = commonAppData + "\\Microsoft\\User Account Pictures\\" + User + ".bmp";

                Image img = new Image();
                img.Source = new BitmapImage(new Uri(Picture));

                VisualBrush visualBrush2 = new VisualBrush(img);
                // UniformToFill keeps the picture's aspect ratio and crops it to cover the whole
                // shape.
                visualBrush2.Stretch = Stretch.UniformToFill;

                this.UserPic.Fill = visualBrush2;

                this.User.Content = User;

                // Returning here keeps the newer-OS steps below from replacing the picture and
                // name.
                return;
            }

            var User7 = System.Environment.GetEnvironmentVariable("USERNAME");

            var temp7 = System.Environment.GetEnvironmentVariable("TEMP");

            var Picture7 = temp7 + "\\" + User7 + ".bmp";
            Image img7 = new Image();
            img7.Source = new BitmapImage(new Uri(Picture7));

            VisualBrush visualBrush = new VisualBrush(img7);
            visualBrush.Stretch = Stretch.UniformToFill;

            this.UserPic.Fill = visualBrush;

            this.User.Content = User7;
        }
    }
}
