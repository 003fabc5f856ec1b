// Receives a session event of the messenger program, here its stand-in, through an event provider.
using System;
using MessengerPrivate;
using MessengerProgram;

MessengerObject messenger = new MessengerObject();
using (DMsgrSessionEvents_EventProvider session = new DMsgrSessionEvents_EventProvider(messenger))
{
    session.OnTermination += (code, message) => Console.WriteLine("OnTermination: code " + code + ", message \"" + message + "\"");

    // The messenger program raises the event at every advised sink.
    foreach (DMsgrSessionEvents sink in messenger.Sinks<DMsgrSessionEvents>())
        sink.OnTermination(3, "The contact ended the session");
}
