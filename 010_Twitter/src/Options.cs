/*
 * Options panel control whose content is built from its markup by InitializeComponent.
 */
using System.Windows.Controls;

namespace Twitter {
    public partial class Options : UserControl {
        public Options() {
            this.InitializeComponent();
        }
    }
}
