/*
 * Backs an options panel: a button opens a folder picker that starts from the directory text box
 * and writes the chosen folder back to it, while the transitions check box turns the effect combo
 * box on or off.
 */
using Microsoft.WindowsAPICodePack.Dialogs;

namespace SlideShow
{
    /// <summary>
    /// Interaction logic for Options.xaml
    /// </summary>
    public partial class Options : System.Windows.Controls.UserControl
    {
        public Options()
        {
            InitializeComponent();
        }

        private void ChangeDirButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            CommonOpenFileDialog cofd = new CommonOpenFileDialog();
            cofd.IsFolderPicker = true;
            cofd.InitialDirectory = DirectoryTextBox.Text;
            // Only an Ok result copies the chosen folder path into the text box, so cancelling
            // leaves it unchanged.
            if (cofd.ShowDialog() == CommonFileDialogResult.Ok)
            {
                DirectoryTextBox.Text = cofd.FileName;
            }
        }

        private void UseTransitionsCheckBox_Checked(object sender, System.Windows.RoutedEventArgs e)
        {
            EffectComboBox.IsEnabled = true;
        }
        private void UseTransitionsCheckBox_Unchecked(object sender, System.Windows.RoutedEventArgs e)
        {
            EffectComboBox.IsEnabled = false;
        }
    }
    
}
