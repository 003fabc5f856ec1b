// Stand-in for the host library's calculator button (used by tile 003). A Border rather than a
// Button, so that MouseLeftButtonDown reaches the tile's handlers.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Tile
{
    public class CButton : Border
    {
        private readonly TextBlock caption = new TextBlock();

        public CButton()
        {
            Background = Brushes.LightGray;
            BorderBrush = Brushes.Gray;
            BorderThickness = new Thickness(1);
            CornerRadius = new CornerRadius(3);
            caption.HorizontalAlignment = HorizontalAlignment.Center;
            caption.VerticalAlignment = VerticalAlignment.Center;
            Child = caption;
        }

        /// <summary>
        /// The caption the button shows.
        /// </summary>
        public string Txt
        {
            get { return caption.Text; }
            set { caption.Text = value; }
        }
    }
}
