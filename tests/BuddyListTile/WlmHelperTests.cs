/*
 * Checks that WlmHelper.GetStatusMessage gives the tooltip text for each MISTATUS value listed
 * here, and null for a code outside that list.
 */
using BuddyListTile;
using MessengerAPI;
using Xunit;

namespace Tiles.Tests.BuddyListTile
{
    public class WlmHelperTests
    {
        [Fact]
        public void EachListedStatusHasItsTooltipText()
        {
            // Each assertion pairs one status with its text; the texts do not always follow the
            // member names, as MISTATUS_ON_THE_PHONE gives "In a call" and the disconnecting state
            // gives just "Disconnecting".
            Assert.Equal("Online", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_ONLINE));
            Assert.Equal("Invisible", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_INVISIBLE));
            Assert.Equal("Synchronizing with server", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_LOCAL_SYNCHRONIZING_WITH_SERVER));
            Assert.Equal("Finding server", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_LOCAL_FINDING_SERVER));
            Assert.Equal("Connecting to server", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_LOCAL_CONNECTING_TO_SERVER));
            Assert.Equal("Disconnecting", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER));
            Assert.Equal("Offline", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_OFFLINE));
            Assert.Equal("Idle", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_IDLE));
            Assert.Equal("Away", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_AWAY));
            Assert.Equal("Busy", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_BUSY));
            Assert.Equal("Be right back", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_BE_RIGHT_BACK));
            Assert.Equal("Out to lunch", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_OUT_TO_LUNCH));
            Assert.Equal("Unknown", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_UNKNOWN));
            Assert.Equal("In a call", WlmHelper.GetStatusMessage(MISTATUS.MISTATUS_ON_THE_PHONE));
        }

        [Fact]
        public void AnUnlistedCodeGivesNull()
        {
            // An enum cast accepts any int, so 999 reaches the method as a code that no assertion
            // above names.
            Assert.Null(WlmHelper.GetStatusMessage((MISTATUS)999));
        }
    }
}
