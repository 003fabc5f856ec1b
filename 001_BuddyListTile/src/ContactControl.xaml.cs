/*
 * Shows one messenger contact as a row in the sidebar list: a status icon chosen from the
 * contact's status, the friendly name, and a tooltip with the name, a status label from WlmHelper
 * and the sign-in name. The contact is stored so that a double-click handler can read it back
 * through Contact.
 */
using System;
using MessengerAPI;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace BuddyListTile
{
    /// <summary>
    /// Interaction logic for ContactControl.xaml
    /// </summary>
    public partial class ContactControl : UserControl
    {
        /// <summary>
        /// Set only by the contact constructor; a control built with the parameterless constructor
        /// returns null from Contact.
        /// </summary>
        MessengerAPI.IMessengerContact _contact;

        public ContactControl()
        {
            InitializeComponent();
        }
        public MessengerAPI.IMessengerContact Contact
        {
            get
            {
                return _contact;
            }
        }
        /// <summary>
        /// Chaining to this() runs InitializeComponent first, so statusImage and nameTextBlock
        /// exist before the status switch and the name assignment use them.
        /// </summary>
        public ContactControl(MessengerAPI.IMessengerContact contact)
            : this()
        {
            _contact = contact;

            // Several statuses share one icon, so only four images are used: online, offline, away
            // and busy.
            switch (contact.Status)
            {
                case MISTATUS.MISTATUS_ONLINE:
                    statusImage.Source = new BitmapImage(new Uri("/BuddyListTile;component/online.png", UriKind.Relative));
                    break;
                case MISTATUS.MISTATUS_OFFLINE:
                    statusImage.Source = new BitmapImage(new Uri("/BuddyListTile;component/offline.png", UriKind.Relative));
                    break;
                case MISTATUS.MISTATUS_AWAY:
                case MISTATUS.MISTATUS_BE_RIGHT_BACK:
                case MISTATUS.MISTATUS_IDLE:
                case MISTATUS.MISTATUS_OUT_TO_LUNCH:
                    statusImage.Source = new BitmapImage(new Uri("/BuddyListTile;component/away.png", UriKind.Relative));
                    break;
                case MISTATUS.MISTATUS_BUSY:
                case MISTATUS.MISTATUS_ON_THE_PHONE:
                    statusImage.Source = new BitmapImage(new Uri("/BuddyListTile;component/busy.png", UriKind.Relative));
                    break;
                // Any status not listed above, such as MISTATUS_INVISIBLE or a connecting state,
                // shows the offline icon.
                default:
                    statusImage.Source = new BitmapImage(new Uri("/BuddyListTile;component/offline.png", UriKind.Relative));
                    break;
            }
            nameTextBlock.Text = contact.FriendlyName;

            // For a contact named Sam with status MISTATUS_BUSY, the first line reads "Sam (Busy)"
            // and the second holds the sign-in name in angle brackets; if GetStatusMessage returns
            // null, the parentheses are left empty.
            var tooltip = String.Format("{0} ({1})\n<{2}>",
                contact.FriendlyName, WlmHelper.GetStatusMessage(contact.Status), contact.SigninName);
            ToolTip = tooltip;
        }
    }
}
