using System.Windows.Controls;

namespace Twitter {
    /// <summary>
    /// One post: its author, time and text, and its ID.
    /// </summary>
    public partial class Item : UserControl {
        public long id;

        public Item() {
            this.InitializeComponent();
        }
    }
}
