/*
 * Code-behind for a user control that only loads its XAML content.
 */
namespace SampleTile.Controls
{
    using System.Windows.Controls;

    public partial class FlyoutContent : UserControl
    {
        public FlyoutContent()
        {
            this.InitializeComponent();
        }
    }
}
