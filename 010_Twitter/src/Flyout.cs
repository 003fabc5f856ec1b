/*
 * Posts a status update through the client passed to the constructor when Enter is pressed in the
 * input box, and clears the box once the post succeeds.
 */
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
            // Other keys, and Enter on an empty box, do nothing.
            if (e.Key == Key.Enter && !string.IsNullOrEmpty(Input.Text)) {
                // A failed post keeps its text and shows why, instead of ending the host.
                try {
                    t.Status.Update(Input.Text);
                    Input.Text = "";
                } catch (System.Exception ex) { System.Windows.MessageBox.Show(ex.Message); }
            }
        }
    }
}
