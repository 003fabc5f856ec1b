/*
 * Turns a MISTATUS code into a short English label for display; ContactControl puts it in the
 * tooltip. Each listed code maps to one fixed string, and any code not listed gives null, so
 * callers must allow for a missing label.
 */
using System;
using MessengerAPI;

namespace BuddyListTile
{
    public class WlmHelper
    {
        /// <summary>
        /// For example, MISTATUS_ON_THE_PHONE gives "In a call" and
        /// MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER gives "Disconnecting"; String.Format with no
        /// placeholders returns the text unchanged.
        /// </summary>
        public static string GetStatusMessage(MISTATUS code)
        {
            switch (code)
            {
                case MISTATUS.MISTATUS_ONLINE:
                    return String.Format("Online");
                case MISTATUS.MISTATUS_INVISIBLE:
                    return String.Format("Invisible");
                case MISTATUS.MISTATUS_LOCAL_SYNCHRONIZING_WITH_SERVER:
                    return String.Format("Synchronizing with server");
                case MISTATUS.MISTATUS_LOCAL_FINDING_SERVER:
                    return String.Format("Finding server");
                case MISTATUS.MISTATUS_LOCAL_CONNECTING_TO_SERVER:
                    return String.Format("Connecting to server");
                case MISTATUS.MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER:
                    return String.Format("Disconnecting");
                case MISTATUS.MISTATUS_OFFLINE:
                    return String.Format("Offline");
                case MISTATUS.MISTATUS_IDLE:
                    return String.Format("Idle");
                case MISTATUS.MISTATUS_AWAY:
                    return String.Format("Away");
                case MISTATUS.MISTATUS_BUSY:
                    return String.Format("Busy");
                case MISTATUS.MISTATUS_BE_RIGHT_BACK:
                    return String.Format("Be right back");
                case MISTATUS.MISTATUS_OUT_TO_LUNCH:
                    return String.Format("Out to lunch");
                case MISTATUS.MISTATUS_ON_THE_PHONE:
                    return String.Format("In a call");
                case MISTATUS.MISTATUS_UNKNOWN:
                    return String.Format("Unknown");
                // A code outside the cases above yields null rather than a label.
                default:
                    return null;
            }     
        }
    }
}
