/*
 * Hosts the Twitter control as a tile. Load builds the control, wires up its flyout request and
 * restores login, password, post count and refresh interval from stored settings. Unload writes
 * those settings back before stopping the control. The password is stored encrypted with Windows
 * data protection for the current user. Flyout requests from the control carry the client and an
 * optional user name, and ShowFlyout turns them into a prefilled compose box.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using TileLib;
using System.Windows.Controls;

namespace Twitter {
    public class Tile : BaseTile {
        private Twitter Content;
        private Twitterizer.Framework.Twitter t;

        public override UserControl Load() {
            Content = new Twitter();
            Caption = "Twitter";
            Content.ShowFlyout += new Twitter.ShowFlyoutDelegate(Content_ShowFlyout);
            // This call must come first, since it creates the options panel and the timer that the
            // lines below use.
            Content.Load();

            // Loads user properties
            Content.UserNameTextBox.Text = (string)ReadSetting("Twitter", "Login");
            Content.PasswordBox.Password = UnprotectPassword((string)ReadSetting("Twitter", "Password"));
            var a = ReadSetting("Twitter", "TweetsCount");
            try {
                // A missing or non-positive value falls back to 10. A stored value that is not an
                // int makes the cast throw; the catch then shows the message and leaves the
                // remaining values at their defaults of 10.
                if (a == null || (int)a <= 0)
                    a = 10;
                Content.tweetsCount = (int)a;
                var b = ReadSetting("Twitter", "UpdateTime");
                if (b == null || (int)b <= 0)
                    b = 10;
                Content.timer.Interval = TimeSpan.FromSeconds((int)b);
            } catch (Exception e) { System.Windows.MessageBox.Show(e.Message); }
            // The options boxes hold the values in effect from here on, for Unload to save.
            Content.options.UpdateTimeTextBox.Text = Content.timer.Interval.TotalSeconds.ToString();
            Content.options.TweetsCountTextBox.Text = Content.tweetsCount.ToString();
            return Content;
        }

        private void Content_ShowFlyout(string name, Twitterizer.Framework.Twitter t) {
            flyout_TargetName = name;
            this.t = t;
            ShowFlyout();
        }

        private string flyout_TargetName = "";
        public override void ShowFlyout() {
            // t is set only by a flyout request from the control, so nothing is shown until one
            // arrives with a client. The last target name is reused; for example "bob" prefills
            // "@bob ".
            if (t != null) {
                Flyout flyout = new Flyout(t);
                if (!string.IsNullOrEmpty(flyout_TargetName))
                    flyout.Input.Text = "@" + flyout_TargetName + " ";
                FlyoutContent = flyout;
                base.ShowFlyout();
            }
                
        }
        
        public override void ShowOptions() {
            OptionsContent = Content.options;
            base.ShowOptions();
        }

        public override void ChangeSide(int side) {
            base.ChangeSide(side);
        }

        private static string ProtectPassword(string password) {
            if (string.IsNullOrEmpty(password))
                return password;
            byte[] data = ProtectedData.Protect(Encoding.UTF8.GetBytes(password), null, DataProtectionScope.CurrentUser);
            return Convert.ToBase64String(data);
        }

        /// <summary>
        /// The input is returned unchanged when it is not Base64 or cannot be decrypted for this
        /// user, so a plain-text stored value still fills the password box.
        /// </summary>
        private static string UnprotectPassword(string stored) {
            if (string.IsNullOrEmpty(stored))
                return stored;
            try {
                byte[] data = ProtectedData.Unprotect(Convert.FromBase64String(stored), null, DataProtectionScope.CurrentUser);
                return Encoding.UTF8.GetString(data);
            } catch (FormatException) {
                return stored;
            } catch (CryptographicException) {
                return stored;
            }
        }

        public override void Unload() {
            // Saves user properties                        
            base.Unload();
            WriteSetting("Twitter", "Login", Content.UserNameTextBox.Text);
            WriteSetting("Twitter", "Password", ProtectPassword(Content.PasswordBox.Password));
            // The options boxes hold either the values set in Load or the values the options panel
            // restored when it closed.
            WriteSetting("Twitter", "TweetsCount", Convert.ToInt32(Content.options.TweetsCountTextBox.Text));
            WriteSetting("Twitter", "UpdateTime", Convert.ToInt32(Content.options.UpdateTimeTextBox.Text));
            Content.Unload();
        }
    }
}
