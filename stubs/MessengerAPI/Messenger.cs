// Stand-in for the Messenger program behind its API (the interop of tile 001): the program is not
// part of this repository and cannot run here. It holds only the members the tile calls. Every
// MessengerClass of a process shares one state, as every client shares the one running Messenger.
// The contacts are read from MessengerContacts.txt beside this assembly, one a line:
// sign-in name, friendly name and status (a MISTATUS name), separated by tabs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace MessengerAPI
{
    public enum MISTATUS
    {
        MISTATUS_UNKNOWN,
        MISTATUS_OFFLINE,
        MISTATUS_ONLINE,
        MISTATUS_INVISIBLE,
        MISTATUS_BUSY,
        MISTATUS_BE_RIGHT_BACK,
        MISTATUS_IDLE,
        MISTATUS_AWAY,
        MISTATUS_ON_THE_PHONE,
        MISTATUS_OUT_TO_LUNCH,
        MISTATUS_LOCAL_FINDING_SERVER,
        MISTATUS_LOCAL_CONNECTING_TO_SERVER,
        MISTATUS_LOCAL_SYNCHRONIZING_WITH_SERVER,
        MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER
    }

    public interface IMessengerContact
    {
        MISTATUS Status { get; }
        string FriendlyName { get; }
        string SigninName { get; }
    }

    public interface IMessengerContacts : IEnumerable
    {
    }

    public interface IMessengerWindow
    {
        void Show();
    }

    public class MessengerClass
    {
        private static MISTATUS myStatus = MISTATUS.MISTATUS_OFFLINE;
        private static readonly MessengerWindow mainWindow = new MessengerWindow();

        public MISTATUS MyStatus
        {
            get { return myStatus; }
        }

        /// <summary>
        /// The contact list; empty while signed out.
        /// </summary>
        public object MyContacts
        {
            get
            {
                Contacts contacts = new Contacts();
                string path = Path.Combine(Path.GetDirectoryName(typeof(MessengerClass).Assembly.Location), "MessengerContacts.txt");
                if (myStatus != MISTATUS.MISTATUS_OFFLINE && File.Exists(path))
                {
                    foreach (string line in File.ReadAllLines(path))
                    {
                        string[] fields = line.Split('\t');
                        if (fields.Length == 3)
                            contacts.Add(new Contact(fields[0], fields[1], (MISTATUS)Enum.Parse(typeof(MISTATUS), fields[2].Trim(), true)));
                    }
                }
                return contacts;
            }
        }

        /// <summary>
        /// Messenger's main window.
        /// </summary>
        public object Window
        {
            get { return mainWindow; }
        }

        public void AutoSignin()
        {
            myStatus = MISTATUS.MISTATUS_ONLINE;
        }

        public object InstantMessage(object contact)
        {
            return new ConversationWindow((IMessengerContact)contact);
        }
    }

    public class Contact : IMessengerContact
    {
        public Contact(string signinName, string friendlyName, MISTATUS status)
        {
            SigninName = signinName;
            FriendlyName = friendlyName;
            Status = status;
        }

        public MISTATUS Status { get; private set; }
        public string FriendlyName { get; private set; }
        public string SigninName { get; private set; }
    }

    public class Contacts : List<IMessengerContact>, IMessengerContacts
    {
    }

    public class MessengerWindow : IMessengerWindow
    {
        public bool Shown { get; private set; }

        public void Show()
        {
            Shown = true;
        }
    }

    /// <summary>
    /// A conversation with one contact.
    /// </summary>
    public class ConversationWindow : MessengerWindow
    {
        public ConversationWindow(IMessengerContact contact)
        {
            Contact = contact;
        }

        public IMessengerContact Contact { get; private set; }
    }
}
