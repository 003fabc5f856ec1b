using System.Windows.Controls;
using TileLib;
using System.Windows.Input;

namespace Twitter {
    public partial class Flyout : UserControl {
        Twitterizer.Framework.Twitter t;

        public Flyout(Twitterizer.Framework.Twitter t) {
            this.InitializeComponent();            
            this.t = t;
        }

        private void Input_KeyDown(object sender, KeyEventArgs e) {
            if (e.Key == Key.Enter && !string.IsNullOrEmpty(Input.Text)) {
                t.Status.Update(Input.Text);
                Input.Text = "";
            }
        }
    }
}
